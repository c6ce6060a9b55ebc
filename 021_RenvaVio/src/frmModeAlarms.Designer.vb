<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmModeAlarms
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents imgListMisc As System.Windows.Forms.ImageList
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTopHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTimeTaken As System.Windows.Forms.Label
    Friend WithEvents pnlProperties As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chField As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwLeft As System.Windows.Forms.ListView
    Friend WithEvents lvwRight As System.Windows.Forms.ListView
    Friend WithEvents sptMid As System.Windows.Forms.Splitter
    Friend WithEvents pnlLastComm As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents lblTimeTakenValue As System.Windows.Forms.Label
    Friend WithEvents pnlController As System.Windows.Forms.Panel
    Friend WithEvents lblCtlr As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents lblController As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModeAlarms))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlProperties = New System.Windows.Forms.Panel
        Me.lvwRight = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.imgListMisc = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lvwLeft = New System.Windows.Forms.ListView
        Me.chField = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.pnlTopHeader = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlController = New System.Windows.Forms.Panel
        Me.lblController = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblCtlr = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlLastComm = New System.Windows.Forms.Panel
        Me.lblTimeTakenValue = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.lblTimeTaken = New System.Windows.Forms.Label
        Me.sptMid = New System.Windows.Forms.Splitter
        Me.pnlBottom.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlProperties.SuspendLayout()
        Me.pnlTopHeader.SuspendLayout()
        Me.pnlController.SuspendLayout()
        Me.pnlLastComm.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 473)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(697, 40)
        Me.pnlBottom.TabIndex = 21
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(609, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMD_EXIT_160")
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlProperties)
        Me.pnlMain.Controls.Add(Me.pnlTopHeader)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(697, 473)
        Me.pnlMain.TabIndex = 22
        '
        'pnlProperties
        '
        Me.pnlProperties.Controls.Add(Me.lvwRight)
        Me.pnlProperties.Controls.Add(Me.Splitter1)
        Me.pnlProperties.Controls.Add(Me.lvwLeft)
        Me.pnlProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProperties.Location = New System.Drawing.Point(0, 72)
        Me.pnlProperties.Name = "pnlProperties"
        Me.pnlProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlProperties.Size = New System.Drawing.Size(697, 401)
        Me.pnlProperties.TabIndex = 33
        '
        'lvwRight
        '
        Me.lvwRight.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwRight.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRight.FullRowSelect = True
        Me.lvwRight.GridLines = True
        Me.lvwRight.Location = New System.Drawing.Point(356, 3)
        Me.lvwRight.Name = "lvwRight"
        Me.lvwRight.Size = New System.Drawing.Size(338, 395)
        Me.lvwRight.SmallImageList = Me.imgListMisc
        Me.lvwRight.TabIndex = 25
        Me.lvwRight.UseCompatibleStateImageBehavior = False
        Me.lvwRight.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = GenericCommManager.I18n.GetString("FRMM_PROPERT_1006")
        Me.ColumnHeader1.Width = 231
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = GenericCommManager.I18n.GetString("CTLC_STATUS_257")
        Me.ColumnHeader2.Width = 78
        '
        'imgListMisc
        '
        Me.imgListMisc.ImageStream = CType(resources.GetObject("imgListMisc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListMisc.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListMisc.Images.SetKeyName(0, "")
        Me.imgListMisc.Images.SetKeyName(1, "")
        Me.imgListMisc.Images.SetKeyName(2, "")
        Me.imgListMisc.Images.SetKeyName(3, "")
        Me.imgListMisc.Images.SetKeyName(4, "")
        Me.imgListMisc.Images.SetKeyName(5, "")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(351, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 395)
        Me.Splitter1.TabIndex = 24
        Me.Splitter1.TabStop = False
        '
        'lvwLeft
        '
        Me.lvwLeft.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chField, Me.chValue})
        Me.lvwLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvwLeft.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwLeft.FullRowSelect = True
        Me.lvwLeft.GridLines = True
        Me.lvwLeft.Location = New System.Drawing.Point(3, 3)
        Me.lvwLeft.Name = "lvwLeft"
        Me.lvwLeft.Size = New System.Drawing.Size(348, 395)
        Me.lvwLeft.SmallImageList = Me.imgListMisc
        Me.lvwLeft.TabIndex = 23
        Me.lvwLeft.UseCompatibleStateImageBehavior = False
        Me.lvwLeft.View = System.Windows.Forms.View.Details
        '
        'chField
        '
        Me.chField.Text = GenericCommManager.I18n.GetString("FRMM_PROPERT_1006")
        Me.chField.Width = 245
        '
        'chValue
        '
        Me.chValue.Text = GenericCommManager.I18n.GetString("CTLC_STATUS_257")
        Me.chValue.Width = 75
        '
        'pnlTopHeader
        '
        Me.pnlTopHeader.Controls.Add(Me.Splitter5)
        Me.pnlTopHeader.Controls.Add(Me.pnlController)
        Me.pnlTopHeader.Controls.Add(Me.Splitter3)
        Me.pnlTopHeader.Controls.Add(Me.pnlLastComm)
        Me.pnlTopHeader.Controls.Add(Me.sptMid)
        Me.pnlTopHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopHeader.Name = "pnlTopHeader"
        Me.pnlTopHeader.Size = New System.Drawing.Size(697, 72)
        Me.pnlTopHeader.TabIndex = 32
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter5.Location = New System.Drawing.Point(0, 61)
        Me.Splitter5.MinExtra = 250
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(697, 5)
        Me.Splitter5.TabIndex = 36
        Me.Splitter5.TabStop = False
        '
        'pnlController
        '
        Me.pnlController.Controls.Add(Me.lblController)
        Me.pnlController.Controls.Add(Me.Splitter4)
        Me.pnlController.Controls.Add(Me.lblCtlr)
        Me.pnlController.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlController.Location = New System.Drawing.Point(0, 37)
        Me.pnlController.Name = "pnlController"
        Me.pnlController.Size = New System.Drawing.Size(697, 24)
        Me.pnlController.TabIndex = 35
        '
        'lblController
        '
        Me.lblController.BackColor = System.Drawing.Color.Lavender
        Me.lblController.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblController.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblController.Location = New System.Drawing.Point(157, 0)
        Me.lblController.Name = "lblController"
        Me.lblController.Size = New System.Drawing.Size(540, 24)
        Me.lblController.TabIndex = 32
        Me.lblController.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Location = New System.Drawing.Point(152, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 24)
        Me.Splitter4.TabIndex = 31
        Me.Splitter4.TabStop = False
        '
        'lblCtlr
        '
        Me.lblCtlr.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCtlr.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCtlr.Location = New System.Drawing.Point(0, 0)
        Me.lblCtlr.Name = "lblCtlr"
        Me.lblCtlr.Size = New System.Drawing.Size(152, 24)
        Me.lblCtlr.TabIndex = 29
        Me.lblCtlr.Text = GenericCommManager.I18n.GetString("FRMM_CONTROL_1867")
        Me.lblCtlr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 32)
        Me.Splitter3.MinExtra = 250
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(697, 5)
        Me.Splitter3.TabIndex = 34
        Me.Splitter3.TabStop = False
        '
        'pnlLastComm
        '
        Me.pnlLastComm.Controls.Add(Me.lblTimeTakenValue)
        Me.pnlLastComm.Controls.Add(Me.Splitter2)
        Me.pnlLastComm.Controls.Add(Me.lblTimeTaken)
        Me.pnlLastComm.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLastComm.Location = New System.Drawing.Point(0, 5)
        Me.pnlLastComm.Name = "pnlLastComm"
        Me.pnlLastComm.Size = New System.Drawing.Size(697, 27)
        Me.pnlLastComm.TabIndex = 33
        '
        'lblTimeTakenValue
        '
        Me.lblTimeTakenValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblTimeTakenValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTimeTakenValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTimeTakenValue.Location = New System.Drawing.Point(157, 0)
        Me.lblTimeTakenValue.Name = "lblTimeTakenValue"
        Me.lblTimeTakenValue.Size = New System.Drawing.Size(540, 27)
        Me.lblTimeTakenValue.TabIndex = 31
        Me.lblTimeTakenValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(152, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 27)
        Me.Splitter2.TabIndex = 30
        Me.Splitter2.TabStop = False
        '
        'lblTimeTaken
        '
        Me.lblTimeTaken.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTimeTaken.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeTaken.Location = New System.Drawing.Point(0, 0)
        Me.lblTimeTaken.Name = "lblTimeTaken"
        Me.lblTimeTaken.Size = New System.Drawing.Size(152, 27)
        Me.lblTimeTaken.TabIndex = 28
        Me.lblTimeTaken.Text = GenericCommManager.I18n.GetString("FRMM_LASTCOM_1868")
        Me.lblTimeTaken.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sptMid
        '
        Me.sptMid.BackColor = System.Drawing.Color.LightSteelBlue
        Me.sptMid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sptMid.Dock = System.Windows.Forms.DockStyle.Top
        Me.sptMid.Location = New System.Drawing.Point(0, 0)
        Me.sptMid.MinExtra = 250
        Me.sptMid.Name = "sptMid"
        Me.sptMid.Size = New System.Drawing.Size(697, 5)
        Me.sptMid.TabIndex = 32
        Me.sptMid.TabStop = False
        '
        'frmModeAlarms
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(697, 513)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmModeAlarms"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRMM_MODEALA_1008")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlProperties.ResumeLayout(False)
        Me.pnlTopHeader.ResumeLayout(False)
        Me.pnlController.ResumeLayout(False)
        Me.pnlLastComm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
