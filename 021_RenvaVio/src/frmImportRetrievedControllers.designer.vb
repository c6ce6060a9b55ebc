Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportRetrievedControllers
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lvwControllers As System.Windows.Forms.ListView
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents ch1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ch2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents CtlNoDataToDisplay1 As RenvaVio.ctlNoDataToDisplay
    Friend WithEvents lblAppliesTo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportRetrievedControllers))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lvwControllers = New System.Windows.Forms.ListView
        Me.ch1 = New System.Windows.Forms.ColumnHeader
        Me.ch2 = New System.Windows.Forms.ColumnHeader
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.lblAppliesTo = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.CtlNoDataToDisplay1 = New RenvaVio.ctlNoDataToDisplay
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(3, 324)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(625, 40)
        Me.pnlBottom.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(509, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = Global.GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(397, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = Global.GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.CtlNoDataToDisplay1)
        Me.pnlTop.Controls.Add(Me.lvwControllers)
        Me.pnlTop.Controls.Add(Me.btnSelectAll)
        Me.pnlTop.Controls.Add(Me.lblMessage)
        Me.pnlTop.Controls.Add(Me.btnClearAll)
        Me.pnlTop.Controls.Add(Me.lblAppliesTo)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(625, 321)
        Me.pnlTop.TabIndex = 9
        '
        'lvwControllers
        '
        Me.lvwControllers.CheckBoxes = True
        Me.lvwControllers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch1, Me.ch2})
        Me.lvwControllers.FullRowSelect = True
        Me.lvwControllers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwControllers.HideSelection = False
        Me.lvwControllers.Location = New System.Drawing.Point(11, 88)
        Me.lvwControllers.MultiSelect = False
        Me.lvwControllers.Name = "lvwControllers"
        Me.lvwControllers.Size = New System.Drawing.Size(606, 180)
        Me.lvwControllers.TabIndex = 7
        Me.lvwControllers.UseCompatibleStateImageBehavior = False
        Me.lvwControllers.View = System.Windows.Forms.View.Details
        '
        'ch1
        '
        Me.ch1.Text = Global.GenericCommManager.I18n.GetString("CTLC_CONTROL_244")
        Me.ch1.Width = 310
        '
        'ch2
        '
        Me.ch2.Text = Global.GenericCommManager.I18n.GetString("CTLS_SITENAM_1676")
        Me.ch2.Width = 291
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Enabled = False
        Me.btnSelectAll.Location = New System.Drawing.Point(404, 274)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(103, 24)
        Me.btnSelectAll.TabIndex = 4
        Me.btnSelectAll.Text = Global.GenericCommManager.I18n.GetString("FRMI_SELECTA_1857")
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font(Global.GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, Global.GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(10, 19)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(600, 34)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = Global.GenericCommManager.I18n.GetString("FRMI_AREYOUS_1859")
        '
        'btnClearAll
        '
        Me.btnClearAll.Enabled = False
        Me.btnClearAll.Location = New System.Drawing.Point(507, 274)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(108, 24)
        Me.btnClearAll.TabIndex = 4
        Me.btnClearAll.Text = Global.GenericCommManager.I18n.GetString("FRMI_CLEARSE_1860")
        '
        'lblAppliesTo
        '
        Me.lblAppliesTo.Font = New System.Drawing.Font(Global.GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, Global.GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppliesTo.Location = New System.Drawing.Point(10, 60)
        Me.lblAppliesTo.Name = "lblAppliesTo"
        Me.lblAppliesTo.Size = New System.Drawing.Size(599, 18)
        Me.lblAppliesTo.TabIndex = 0
        Me.lblAppliesTo.Text = Global.GenericCommManager.I18n.GetString("FRMI_PLEASEC_1861")
        Me.lblAppliesTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(3, 319)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(625, 5)
        Me.Splitter1.TabIndex = 10
        Me.Splitter1.TabStop = False
        '
        'CtlNoDataToDisplay1
        '
        Me.CtlNoDataToDisplay1.Location = New System.Drawing.Point(197, 163)
        Me.CtlNoDataToDisplay1.Name = "CtlNoDataToDisplay1"
        Me.CtlNoDataToDisplay1.Size = New System.Drawing.Size(232, 40)
        Me.CtlNoDataToDisplay1.TabIndex = 9
        '
        'frmImportRetrievedControllers
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(631, 367)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportRetrievedControllers"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.GenericCommManager.I18n.GetString("FRMI_REPLACE_1862")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
