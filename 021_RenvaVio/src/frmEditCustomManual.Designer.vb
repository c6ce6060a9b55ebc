<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCustomManual
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ugdEventDelay As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkStationCycleSoak As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblCMName As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblNumEvents As System.Windows.Forms.Label
    Friend WithEvents lblTotalTime As System.Windows.Forms.Label
    Friend WithEvents lblCMEs As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnAddEvent As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CtlMMHHSS1 As RenvaVio.ctlMMHHSS
    Friend WithEvents btnInsertDelay As System.Windows.Forms.Button
    Friend WithEvents btnRemoveEvent As System.Windows.Forms.Button
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lvwStationList As System.Windows.Forms.ListView
    Friend WithEvents lblStations As System.Windows.Forms.Label

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ugdEventDelay_DisplayLayout_Band0 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditCustomManual))
        Me.btnOK = New System.Windows.Forms.Button
        Me.chkStationCycleSoak = New System.Windows.Forms.CheckBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblCMName = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.ugdEventDelay = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblNumEvents = New System.Windows.Forms.Label
        Me.lblTotalTime = New System.Windows.Forms.Label
        Me.lblCMEs = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnAddEvent = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.CtlMMHHSS1 = New RenvaVio.ctlMMHHSS
        Me.btnInsertDelay = New System.Windows.Forms.Button
        Me.btnRemoveEvent = New System.Windows.Forms.Button
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lvwStationList = New System.Windows.Forms.ListView
        Me.lblStations = New System.Windows.Forms.Label
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        CType(Me.ugdEventDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSummary.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(664, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 29)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'chkStationCycleSoak
        '
        Me.chkStationCycleSoak.Location = New System.Drawing.Point(16, 8)
        Me.chkStationCycleSoak.Name = "chkStationCycleSoak"
        Me.chkStationCycleSoak.Size = New System.Drawing.Size(224, 24)
        Me.chkStationCycleSoak.TabIndex = 15
        Me.chkStationCycleSoak.Text = GenericCommManager.I18n.GetString("FRME_USESTAT_1811")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblCMName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(778, 48)
        Me.pnlTop.TabIndex = 19
        '
        'lblCMName
        '
        Me.lblCMName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCMName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblCMName.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCMName.Location = New System.Drawing.Point(0, 13)
        Me.lblCMName.Name = "lblCMName"
        Me.lblCMName.Size = New System.Drawing.Size(778, 23)
        Me.lblCMName.TabIndex = 3
        Me.lblCMName.Text = " Custom Manual  (1) :   ""Greens"""
        Me.lblCMName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 48)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(778, 4)
        Me.Splitter1.TabIndex = 20
        Me.Splitter1.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Controls.Add(Me.chkStationCycleSoak)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 623)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(778, 40)
        Me.pnlBottom.TabIndex = 22
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(554, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 29)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 619)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(778, 4)
        Me.Splitter4.TabIndex = 23
        Me.Splitter4.TabStop = False
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.ugdEventDelay)
        Me.pnlMiddle.Controls.Add(Me.pnlSummary)
        Me.pnlMiddle.Controls.Add(Me.lblCMEs)
        Me.pnlMiddle.Controls.Add(Me.Splitter3)
        Me.pnlMiddle.Controls.Add(Me.Panel4)
        Me.pnlMiddle.Controls.Add(Me.Splitter2)
        Me.pnlMiddle.Controls.Add(Me.Panel3)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 52)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlMiddle.Size = New System.Drawing.Size(778, 567)
        Me.pnlMiddle.TabIndex = 24
        '
        'ugdEventDelay
        '
        Me.ugdEventDelay.Cursor = System.Windows.Forms.Cursors.Hand
        ugdEventDelay_DisplayLayout_Band0.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        ugdEventDelay_DisplayLayout_Band0.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.ugdEventDelay.DisplayLayout.BandsSerializer.Add(ugdEventDelay_DisplayLayout_Band0)
        Appearance1.BackColor = System.Drawing.Color.Gainsboro
        Me.ugdEventDelay.DisplayLayout.EmptyRowSettings.RowAppearance = Appearance1
        Me.ugdEventDelay.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Me.ugdEventDelay.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ugdEventDelay.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugdEventDelay.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugdEventDelay.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.ugdEventDelay.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Me.ugdEventDelay.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.ugdEventDelay.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugdEventDelay.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugdEventDelay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugdEventDelay.Location = New System.Drawing.Point(453, 25)
        Me.ugdEventDelay.Name = "ugdEventDelay"
        Me.ugdEventDelay.Size = New System.Drawing.Size(323, 492)
        Me.ugdEventDelay.TabIndex = 25
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.Label6)
        Me.pnlSummary.Controls.Add(Me.lblNumEvents)
        Me.pnlSummary.Controls.Add(Me.lblTotalTime)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSummary.Location = New System.Drawing.Point(453, 517)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(323, 48)
        Me.pnlSummary.TabIndex = 24
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 14)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = GenericCommManager.I18n.GetString("FRME_TOTAL_1812")
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNumEvents
        '
        Me.lblNumEvents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNumEvents.Location = New System.Drawing.Point(109, 8)
        Me.lblNumEvents.Name = "lblNumEvents"
        Me.lblNumEvents.Size = New System.Drawing.Size(56, 16)
        Me.lblNumEvents.TabIndex = 13
        Me.lblNumEvents.Text = GenericCommManager.I18n.GetString("FRME_EVENTS_2204")
        Me.lblNumEvents.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotalTime
        '
        Me.lblTotalTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalTime.Location = New System.Drawing.Point(221, 8)
        Me.lblTotalTime.Name = "lblTotalTime"
        Me.lblTotalTime.Size = New System.Drawing.Size(64, 14)
        Me.lblTotalTime.TabIndex = 14
        Me.lblTotalTime.Text = GenericCommManager.I18n.GetString("FRME_TOTALTI_1813")
        Me.lblTotalTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCMEs
        '
        Me.lblCMEs.BackColor = System.Drawing.Color.Silver
        Me.lblCMEs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCMEs.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCMEs.Location = New System.Drawing.Point(453, 2)
        Me.lblCMEs.Name = "lblCMEs"
        Me.lblCMEs.Size = New System.Drawing.Size(323, 23)
        Me.lblCMEs.TabIndex = 22
        Me.lblCMEs.Text = GenericCommManager.I18n.GetString("FRME_STATION_1814")
        Me.lblCMEs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(449, 2)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(4, 563)
        Me.Splitter3.TabIndex = 21
        Me.Splitter3.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnAddEvent)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.CtlMMHHSS1)
        Me.Panel4.Controls.Add(Me.btnInsertDelay)
        Me.Panel4.Controls.Add(Me.btnRemoveEvent)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(325, 2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(124, 563)
        Me.Panel4.TabIndex = 20
        '
        'btnAddEvent
        '
        Me.btnAddEvent.Image = CType(resources.GetObject("btnAddEvent.Image"), System.Drawing.Image)
        Me.btnAddEvent.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddEvent.Location = New System.Drawing.Point(8, 16)
        Me.btnAddEvent.Name = "btnAddEvent"
        Me.btnAddEvent.Size = New System.Drawing.Size(104, 23)
        Me.btnAddEvent.TabIndex = 6
        Me.btnAddEvent.Text = GenericCommManager.I18n.GetString("FRME_ADDEVEN_1815")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = GenericCommManager.I18n.GetString("TEST_RUNTIME_222")
        '
        'CtlMMHHSS1
        '
        Me.CtlMMHHSS1.AlarmDelay = False
        Me.CtlMMHHSS1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlMMHHSS1.Controller = Nothing
        Me.CtlMMHHSS1.Location = New System.Drawing.Point(8, 99)
        Me.CtlMMHHSS1.Name = "CtlMMHHSS1"
        Me.CtlMMHHSS1.ProgIndex = 0
        Me.CtlMMHHSS1.Runtime = Nothing
        Me.CtlMMHHSS1.Size = New System.Drawing.Size(112, 24)
        Me.CtlMMHHSS1.TabIndex = 16
        Me.CtlMMHHSS1.Time = System.TimeSpan.Parse("00:00:00")
        '
        'btnInsertDelay
        '
        Me.btnInsertDelay.Image = CType(resources.GetObject("btnInsertDelay.Image"), System.Drawing.Image)
        Me.btnInsertDelay.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnInsertDelay.Location = New System.Drawing.Point(8, 40)
        Me.btnInsertDelay.Name = "btnInsertDelay"
        Me.btnInsertDelay.Size = New System.Drawing.Size(104, 23)
        Me.btnInsertDelay.TabIndex = 8
        Me.btnInsertDelay.Text = GenericCommManager.I18n.GetString("FRME_INSERTD_1816")
        '
        'btnRemoveEvent
        '
        Me.btnRemoveEvent.Image = CType(resources.GetObject("btnRemoveEvent.Image"), System.Drawing.Image)
        Me.btnRemoveEvent.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveEvent.Location = New System.Drawing.Point(8, 144)
        Me.btnRemoveEvent.Name = "btnRemoveEvent"
        Me.btnRemoveEvent.Size = New System.Drawing.Size(112, 25)
        Me.btnRemoveEvent.TabIndex = 10
        Me.btnRemoveEvent.Text = GenericCommManager.I18n.GetString("FRME_REMOVEE_1817")
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(320, 2)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 563)
        Me.Splitter2.TabIndex = 19
        Me.Splitter2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lvwStationList)
        Me.Panel3.Controls.Add(Me.lblStations)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(2, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel3.Size = New System.Drawing.Size(318, 563)
        Me.Panel3.TabIndex = 18
        '
        'lvwStationList
        '
        Me.lvwStationList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwStationList.HideSelection = False
        Me.lvwStationList.Location = New System.Drawing.Point(2, 25)
        Me.lvwStationList.Name = "lvwStationList"
        Me.lvwStationList.Size = New System.Drawing.Size(314, 536)
        Me.lvwStationList.TabIndex = 4
        Me.lvwStationList.UseCompatibleStateImageBehavior = False
        Me.lvwStationList.View = System.Windows.Forms.View.List
        '
        'lblStations
        '
        Me.lblStations.BackColor = System.Drawing.Color.Silver
        Me.lblStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStations.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStations.Location = New System.Drawing.Point(2, 2)
        Me.lblStations.Name = "lblStations"
        Me.lblStations.Size = New System.Drawing.Size(314, 23)
        Me.lblStations.TabIndex = 3
        Me.lblStations.Text = GenericCommManager.I18n.GetString("FRME_STATION_1814")
        Me.lblStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmEditCustomManual
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(778, 663)
        Me.Controls.Add(Me.pnlMiddle)
        Me.Controls.Add(Me.Splitter4)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditCustomManual"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRME_EDITCUS_1818")
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        CType(Me.ugdEventDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSummary.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
