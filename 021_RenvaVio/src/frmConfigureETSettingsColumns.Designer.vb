Imports GenericCommManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigureETSettingsColumns
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim ColumnHeaderAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigureETSettingsColumns))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblCMName = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.grdETColumns = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.grdETColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 399)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(392, 40)
        Me.pnlBottom.TabIndex = 9
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(276, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = Global.GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(164, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = Global.GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 394)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(392, 5)
        Me.Splitter1.TabIndex = 11
        Me.Splitter1.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblCMName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(392, 42)
        Me.pnlTop.TabIndex = 20
        '
        'lblCMName
        '
        Me.lblCMName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCMName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblCMName.Font = New System.Drawing.Font(Global.GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, Global.GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCMName.Location = New System.Drawing.Point(0, 18)
        Me.lblCMName.Name = "lblCMName"
        Me.lblCMName.Size = New System.Drawing.Size(392, 23)
        Me.lblCMName.TabIndex = 3
        Me.lblCMName.Text = Global.GenericCommManager.I18n.GetString("FRMC_SETCOLU_1767")
        Me.lblCMName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 42)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(392, 5)
        Me.Splitter2.TabIndex = 22
        Me.Splitter2.TabStop = False
        '
        'grdETColumns
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grdETColumns.DisplayLayout.Appearance = Appearance1
        Me.grdETColumns.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.grdETColumns.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdETColumns.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdETColumns.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        ColumnHeaderAppearance.BackColor = System.Drawing.SystemColors.ActiveBorder
        ColumnHeaderAppearance.BackColor2 = System.Drawing.SystemColors.ControlDark
        ColumnHeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        ColumnHeaderAppearance.BorderColor = System.Drawing.SystemColors.Window
        Me.grdETColumns.DisplayLayout.GroupByBox.Appearance = ColumnHeaderAppearance
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdETColumns.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.grdETColumns.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdETColumns.DisplayLayout.GroupByBox.Hidden = True
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdETColumns.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.grdETColumns.DisplayLayout.MaxColScrollRegions = 1
        Me.grdETColumns.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdETColumns.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.grdETColumns.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.grdETColumns.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdETColumns.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdETColumns.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdETColumns.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdETColumns.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.grdETColumns.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grdETColumns.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.grdETColumns.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grdETColumns.DisplayLayout.Override.CellAppearance = Appearance8
        Me.grdETColumns.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        Me.grdETColumns.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.grdETColumns.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance13.TextHAlignAsString = "Left"
        Me.grdETColumns.DisplayLayout.Override.HeaderAppearance = Appearance13
        Me.grdETColumns.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.grdETColumns.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance10.BackColor = System.Drawing.SystemColors.Window
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Me.grdETColumns.DisplayLayout.Override.RowAppearance = Appearance10
        Me.grdETColumns.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdETColumns.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdETColumns.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdETColumns.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Appearance11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.grdETColumns.DisplayLayout.Override.TemplateAddRowAppearance = Appearance11
        Me.grdETColumns.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdETColumns.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdETColumns.DisplayLayout.UseFixedHeaders = True
        Me.grdETColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdETColumns.Location = New System.Drawing.Point(0, 47)
        Me.grdETColumns.Name = "grdETColumns"
        Me.grdETColumns.Size = New System.Drawing.Size(392, 347)
        Me.grdETColumns.TabIndex = 23
        Me.grdETColumns.Text = "UltraGrid1"
        '
        'frmConfigureETSettingsColumns
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 439)
        Me.Controls.Add(Me.grdETColumns)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigureETSettingsColumns"
        Me.Text = Global.GenericCommManager.I18n.GetString("FRMC_CONFIGU_1768")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        CType(Me.grdETColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblCMName As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents grdETColumns As Infragistics.Win.UltraWinGrid.UltraGrid
End Class
