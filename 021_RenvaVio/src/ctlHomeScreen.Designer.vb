Partial Class ctlHomeScreen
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

    Friend WithEvents imlSys_Site As System.Windows.Forms.ImageList
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents UltraGroupBox1 As UltraGroupBoxCustom
    Public WithEvents CtlHomeScreenStatusPanel1 As ctlHomeScreenStatusPanel
    Friend WithEvents pnlBrivanixDisplay As System.Windows.Forms.Panel
    Friend WithEvents pnlPrograms As System.Windows.Forms.Panel
    Friend WithEvents EmuDisplayItemsColumn1 As ControllerEmulation.EmuDisplayItemsColumn
    Friend WithEvents splPrograms As System.Windows.Forms.Splitter
    Friend WithEvents pnlGantt As System.Windows.Forms.Panel
    Public WithEvents EmuDisplay1 As ControllerEmulation.EmuDisplay
    Friend WithEvents EmuDisplayHeader1 As ControllerEmulation.EmuDisplayHeader
    Public WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Public WithEvents lstItems As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CtlListener1 As GenericCommManager.ctlListener

    'This call is required by the Windows Form Designer.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlHomeScreen))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim EmuGraphicObjectsDB1 As ControllerEmulation.EmuGraphicObjectsDB = New ControllerEmulation.EmuGraphicObjectsDB()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.imlSys_Site = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.Splitter6 = New System.Windows.Forms.Splitter()
        Me.UltraGroupBox1 = New RenvaVio.UltraGroupBoxCustom()
        Me.CtlHomeScreenStatusPanel1 = New RenvaVio.ctlHomeScreenStatusPanel()
        Me.pnlBrivanixDisplay = New System.Windows.Forms.Panel()
        Me.pnlPrograms = New System.Windows.Forms.Panel()
        Me.EmuDisplayItemsColumn1 = New ControllerEmulation.EmuDisplayItemsColumn()
        Me.splPrograms = New System.Windows.Forms.Splitter()
        Me.pnlGantt = New System.Windows.Forms.Panel()
        Me.EmuDisplay1 = New ControllerEmulation.EmuDisplay()
        Me.EmuDisplayHeader1 = New ControllerEmulation.EmuDisplayHeader()
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lstItems = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.CtlListener1 = New GenericCommManager.ctlListener()
        Me.pnlTop.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.pnlBrivanixDisplay.SuspendLayout()
        Me.pnlPrograms.SuspendLayout()
        Me.pnlGantt.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlSys_Site
        '
        Me.imlSys_Site.ImageStream = CType(resources.GetObject("imlSys_Site.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSys_Site.TransparentColor = System.Drawing.Color.Transparent
        Me.imlSys_Site.Images.SetKeyName(0, "")
        Me.imlSys_Site.Images.SetKeyName(1, "")
        Me.imlSys_Site.Images.SetKeyName(2, "")
        Me.imlSys_Site.Images.SetKeyName(3, "")
        Me.imlSys_Site.Images.SetKeyName(4, "")
        Me.imlSys_Site.Images.SetKeyName(5, "")
        Me.imlSys_Site.Images.SetKeyName(6, "")
        Me.imlSys_Site.Images.SetKeyName(7, "")
        Me.imlSys_Site.Images.SetKeyName(8, "")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Splitter6)
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.Name = "pnlTop"
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter6, "Splitter6")
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.TabStop = False
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Controls.Add(Me.UltraTabControl1)
        Me.UltraGroupBox1.Controls.Add(Me.pnlBrivanixDisplay)
        Me.UltraGroupBox1.Controls.Add(Me.CtlHomeScreenStatusPanel1)
        resources.ApplyResources(Me.UltraGroupBox1, "UltraGroupBox1")
        Appearance2.BackColor = System.Drawing.Color.LightSlateGray
        Appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        resources.ApplyResources(Appearance2.FontData, "Appearance2.FontData")
        resources.ApplyResources(Appearance2, "Appearance2")
        Appearance2.ForceApplyResources = "FontData|"
        Me.UltraGroupBox1.HeaderAppearance = Appearance2
        Me.UltraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopCenter
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'CtlHomeScreenStatusPanel1
        '
        resources.ApplyResources(Me.CtlHomeScreenStatusPanel1, "CtlHomeScreenStatusPanel1")
        Me.CtlHomeScreenStatusPanel1.Name = "CtlHomeScreenStatusPanel1"
        Me.CtlHomeScreenStatusPanel1.SelectedObject = Nothing
        '
        'pnlBrivanixDisplay
        '
        Me.pnlBrivanixDisplay.Controls.Add(Me.pnlGantt)
        Me.pnlBrivanixDisplay.Controls.Add(Me.splPrograms)
        Me.pnlBrivanixDisplay.Controls.Add(Me.pnlPrograms)
        resources.ApplyResources(Me.pnlBrivanixDisplay, "pnlBrivanixDisplay")
        Me.pnlBrivanixDisplay.Name = "pnlBrivanixDisplay"
        '
        'pnlPrograms
        '
        Me.pnlPrograms.Controls.Add(Me.EmuDisplayItemsColumn1)
        resources.ApplyResources(Me.pnlPrograms, "pnlPrograms")
        Me.pnlPrograms.Name = "pnlPrograms"
        '
        'EmuDisplayItemsColumn1
        '
        Me.EmuDisplayItemsColumn1.BackColor = System.Drawing.Color.Gray
        Me.EmuDisplayItemsColumn1.Controller = Nothing
        Me.EmuDisplayItemsColumn1.CurrentDayIndex = 0
        Me.EmuDisplayItemsColumn1.DisplayRowNumber = True
        resources.ApplyResources(Me.EmuDisplayItemsColumn1, "EmuDisplayItemsColumn1")
        Me.EmuDisplayItemsColumn1.HeaderHeight = 27
        Me.EmuDisplayItemsColumn1.Name = "EmuDisplayItemsColumn1"
        Me.EmuDisplayItemsColumn1.RowHeight = 15.0!
        Me.EmuDisplayItemsColumn1.Rows = 60
        '
        'splPrograms
        '
        Me.splPrograms.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splPrograms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splPrograms, "splPrograms")
        Me.splPrograms.Name = "splPrograms"
        Me.splPrograms.TabStop = False
        '
        'pnlGantt
        '
        Me.pnlGantt.Controls.Add(Me.EmuDisplayHeader1)
        Me.pnlGantt.Controls.Add(Me.EmuDisplay1)
        resources.ApplyResources(Me.pnlGantt, "pnlGantt")
        Me.pnlGantt.Name = "pnlGantt"
        '
        'EmuDisplay1
        '
        Me.EmuDisplay1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.EmuDisplay1.ColumnZeroBackColor = System.Drawing.Color.DarkGray
        Me.EmuDisplay1.ControlStatus = ControllerEmulation.EmuDisplay.GraphStatus.Idle
        resources.ApplyResources(Me.EmuDisplay1, "EmuDisplay1")
        EmuGraphicObjectsDB1.Transform = CType(resources.GetObject("EmuGraphicObjectsDB1.Transform"), System.Drawing.PointF)
        EmuGraphicObjectsDB1.ZoomDecimal = 1.0!
        Me.EmuDisplay1.GraphicsDatabase = EmuGraphicObjectsDB1
        Me.EmuDisplay1.GraphicsTransform = Nothing
        Me.EmuDisplay1.HeaderBackColor = System.Drawing.Color.DarkGray
        Me.EmuDisplay1.MaxPrograms = 18
        Me.EmuDisplay1.Name = "EmuDisplay1"
        Me.EmuDisplay1.NonWWGraphicsDB = Nothing
        Me.EmuDisplay1.RowHeight = 15.0!
        '
        'EmuDisplayHeader1
        '
        Me.EmuDisplayHeader1.BackColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.EmuDisplayHeader1, "EmuDisplayHeader1")
        Me.EmuDisplayHeader1.HoursOnly = False
        Me.EmuDisplayHeader1.HoursToDisplay = 24
        Me.EmuDisplayHeader1.Name = "EmuDisplayHeader1"
        '
        'UltraTabControl1
        '
        Appearance4.BackColor2 = System.Drawing.Color.Transparent
        resources.ApplyResources(Appearance4.FontData, "Appearance4.FontData")
        resources.ApplyResources(Appearance4, "Appearance4")
        Appearance4.ForceApplyResources = "FontData|"
        Me.UltraTabControl1.Appearance = Appearance4
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        resources.ApplyResources(Me.UltraTabControl1, "UltraTabControl1")
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        resources.ApplyResources(Appearance3.FontData, "Appearance3.FontData")
        resources.ApplyResources(Appearance3, "Appearance3")
        Appearance3.ForceApplyResources = "FontData|"
        Me.UltraTabControl1.TabHeaderAreaAppearance = Appearance3
        UltraTab1.Key = "SiteView"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.Key = "Communication"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.lstItems)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'lstItems
        '
        Me.lstItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader7})
        resources.ApplyResources(Me.lstItems, "lstItems")
        Me.lstItems.FullRowSelect = True
        Me.lstItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstItems.HideSelection = False
        Me.lstItems.MultiSelect = False
        Me.lstItems.Name = "lstItems"
        Me.lstItems.SmallImageList = Me.imlSys_Site
        Me.lstItems.UseCompatibleStateImageBehavior = False
        Me.lstItems.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ColumnHeader7
        '
        resources.ApplyResources(Me.ColumnHeader7, "ColumnHeader7")
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.CtlListener1)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'CtlListener1
        '
        Me.CtlListener1.ComMGR = Nothing
        resources.ApplyResources(Me.CtlListener1, "CtlListener1")
        Me.CtlListener1.EnabledForEvents = True
        Me.CtlListener1.Items = Nothing
        Me.CtlListener1.Name = "CtlListener1"
        '
        'ctlHomeScreen
        '
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "ctlHomeScreen"
        resources.ApplyResources(Me, "$this")
        Me.pnlTop.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.pnlBrivanixDisplay.ResumeLayout(False)
        Me.pnlPrograms.ResumeLayout(False)
        Me.pnlGantt.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
