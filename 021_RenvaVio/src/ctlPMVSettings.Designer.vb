Imports GenericCommManager

Partial Class ctlPMVSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblHeaderLocation As System.Windows.Forms.Label
    Friend WithEvents lblHeaderSettingStyle As System.Windows.Forms.Label
    Friend WithEvents pnlBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlCol1 As System.Windows.Forms.Panel
    Friend WithEvents lblHeaderPMV As System.Windows.Forms.Label
    Friend WithEvents lblRowPMV1 As System.Windows.Forms.Label
    Friend WithEvents lblRowPM2 As System.Windows.Forms.Label
    Friend WithEvents pnlCol2 As System.Windows.Forms.Panel
    Friend WithEvents cboPMV1Loc As System.Windows.Forms.ComboBox
    Friend WithEvents cboPMV2Loc As System.Windows.Forms.ComboBox
    Friend WithEvents cboPMV1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPMV2 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSensorLocation As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblHeaderLocation = New System.Windows.Forms.Label()
        Me.lblHeaderSettingStyle = New System.Windows.Forms.Label()
        Me.pnlBorder = New System.Windows.Forms.Panel()
        Me.pnlSensorLocation = New System.Windows.Forms.Panel()
        Me.cboPMV2Loc = New System.Windows.Forms.ComboBox()
        Me.cboPMV1Loc = New System.Windows.Forms.ComboBox()
        Me.pnlCol2 = New System.Windows.Forms.Panel()
        Me.cboPMV2 = New System.Windows.Forms.ComboBox()
        Me.cboPMV1 = New System.Windows.Forms.ComboBox()
        Me.pnlCol1 = New System.Windows.Forms.Panel()
        Me.lblRowPM2 = New System.Windows.Forms.Label()
        Me.lblRowPMV1 = New System.Windows.Forms.Label()
        Me.lblHeaderPMV = New System.Windows.Forms.Label()
        Me.pnlBorder.SuspendLayout()
        Me.pnlSensorLocation.SuspendLayout()
        Me.pnlCol2.SuspendLayout()
        Me.pnlCol1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeaderLocation
        '
        Me.lblHeaderLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeaderLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeaderLocation.Location = New System.Drawing.Point(0, 0)
        Me.lblHeaderLocation.Name = "lblHeaderLocation"
        Me.lblHeaderLocation.Size = New System.Drawing.Size(221, 20)
        Me.lblHeaderLocation.TabIndex = 17
        Me.lblHeaderLocation.Text = I18n.GetString("CTLP_LOCATIO_1571")
        Me.lblHeaderLocation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHeaderSettingStyle
        '
        Me.lblHeaderSettingStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeaderSettingStyle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeaderSettingStyle.Location = New System.Drawing.Point(0, 0)
        Me.lblHeaderSettingStyle.Name = "lblHeaderSettingStyle"
        Me.lblHeaderSettingStyle.Size = New System.Drawing.Size(132, 20)
        Me.lblHeaderSettingStyle.TabIndex = 13
        Me.lblHeaderSettingStyle.Text = I18n.GetString("CTLP_SETTING_1572")
        Me.lblHeaderSettingStyle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBorder
        '
        Me.pnlBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBorder.Controls.Add(Me.pnlSensorLocation)
        Me.pnlBorder.Controls.Add(Me.pnlCol2)
        Me.pnlBorder.Controls.Add(Me.pnlCol1)
        Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlBorder.Name = "pnlBorder"
        Me.pnlBorder.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlBorder.Size = New System.Drawing.Size(450, 69)
        Me.pnlBorder.TabIndex = 19
        '
        'pnlSensorLocation
        '
        Me.pnlSensorLocation.Controls.Add(Me.cboPMV2Loc)
        Me.pnlSensorLocation.Controls.Add(Me.cboPMV1Loc)
        Me.pnlSensorLocation.Controls.Add(Me.lblHeaderLocation)
        Me.pnlSensorLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSensorLocation.Location = New System.Drawing.Point(225, 2)
        Me.pnlSensorLocation.Name = "pnlSensorLocation"
        Me.pnlSensorLocation.Size = New System.Drawing.Size(221, 63)
        Me.pnlSensorLocation.TabIndex = 20
        '
        'cboPMV2Loc
        '
        Me.cboPMV2Loc.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboPMV2Loc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPMV2Loc.ItemHeight = 13
        Me.cboPMV2Loc.Location = New System.Drawing.Point(0, 41)
        Me.cboPMV2Loc.Name = "cboPMV2Loc"
        Me.cboPMV2Loc.Size = New System.Drawing.Size(221, 21)
        Me.cboPMV2Loc.TabIndex = 19
        '
        'cboPMV1Loc
        '
        Me.cboPMV1Loc.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboPMV1Loc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPMV1Loc.ItemHeight = 13
        Me.cboPMV1Loc.Location = New System.Drawing.Point(0, 20)
        Me.cboPMV1Loc.Name = "cboPMV1Loc"
        Me.cboPMV1Loc.Size = New System.Drawing.Size(221, 21)
        Me.cboPMV1Loc.TabIndex = 18
        '
        'pnlCol2
        '
        Me.pnlCol2.Controls.Add(Me.cboPMV2)
        Me.pnlCol2.Controls.Add(Me.cboPMV1)
        Me.pnlCol2.Controls.Add(Me.lblHeaderSettingStyle)
        Me.pnlCol2.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCol2.Location = New System.Drawing.Point(93, 2)
        Me.pnlCol2.Name = "pnlCol2"
        Me.pnlCol2.Size = New System.Drawing.Size(132, 63)
        Me.pnlCol2.TabIndex = 19
        '
        'cboPMV2
        '
        Me.cboPMV2.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboPMV2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPMV2.Location = New System.Drawing.Point(0, 41)
        Me.cboPMV2.Name = "cboPMV2"
        Me.cboPMV2.Size = New System.Drawing.Size(132, 21)
        Me.cboPMV2.TabIndex = 18
        '
        'cboPMV1
        '
        Me.cboPMV1.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboPMV1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPMV1.Location = New System.Drawing.Point(0, 20)
        Me.cboPMV1.Name = "cboPMV1"
        Me.cboPMV1.Size = New System.Drawing.Size(132, 21)
        Me.cboPMV1.TabIndex = 17
        '
        'pnlCol1
        '
        Me.pnlCol1.Controls.Add(Me.lblRowPM2)
        Me.pnlCol1.Controls.Add(Me.lblRowPMV1)
        Me.pnlCol1.Controls.Add(Me.lblHeaderPMV)
        Me.pnlCol1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCol1.Location = New System.Drawing.Point(2, 2)
        Me.pnlCol1.Name = "pnlCol1"
        Me.pnlCol1.Size = New System.Drawing.Size(91, 63)
        Me.pnlCol1.TabIndex = 18
        '
        'lblRowPM2
        '
        Me.lblRowPM2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRowPM2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRowPM2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRowPM2.Location = New System.Drawing.Point(0, 41)
        Me.lblRowPM2.Name = "lblRowPM2"
        Me.lblRowPM2.Size = New System.Drawing.Size(91, 20)
        Me.lblRowPM2.TabIndex = 16
        Me.lblRowPM2.Text = I18n.GetString("CTLP_PMV2_1573")
        Me.lblRowPM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRowPMV1
        '
        Me.lblRowPMV1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRowPMV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRowPMV1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRowPMV1.Location = New System.Drawing.Point(0, 20)
        Me.lblRowPMV1.Name = "lblRowPMV1"
        Me.lblRowPMV1.Size = New System.Drawing.Size(91, 21)
        Me.lblRowPMV1.TabIndex = 15
        Me.lblRowPMV1.Text = I18n.GetString("CTLP_PMV1_1574")
        Me.lblRowPMV1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHeaderPMV
        '
        Me.lblHeaderPMV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeaderPMV.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeaderPMV.Location = New System.Drawing.Point(0, 0)
        Me.lblHeaderPMV.Name = "lblHeaderPMV"
        Me.lblHeaderPMV.Size = New System.Drawing.Size(91, 20)
        Me.lblHeaderPMV.TabIndex = 14
        Me.lblHeaderPMV.Text = I18n.GetString("CTLP_PMV_1575")
        Me.lblHeaderPMV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlPMVSettings
        '
        Me.Controls.Add(Me.pnlBorder)
        Me.Name = "ctlPMVSettings"
        Me.Size = New System.Drawing.Size(450, 69)
        Me.pnlBorder.ResumeLayout(False)
        Me.pnlSensorLocation.ResumeLayout(False)
        Me.pnlCol2.ResumeLayout(False)
        Me.pnlCol1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
