<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSiteGlobals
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSiteGlobals))
        Dim appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.lblCommType = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.cboComType = New System.Windows.Forms.ComboBox()
        Me.txtSiteName = New System.Windows.Forms.TextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlPropsTop = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnGetStatus = New System.Windows.Forms.Button()
        Me.btnSiteConnect = New System.Windows.Forms.Button()
        Me.pnlProps = New System.Windows.Forms.Panel()
        Me.pnlModem = New System.Windows.Forms.Panel()
        Me.txtPhoneNumber = New System.Windows.Forms.TextBox()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.pnlIP = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lblIPPort = New System.Windows.Forms.Label()
        Me.lblIPAddress = New System.Windows.Forms.Label()
        Me.txtIPPort = New System.Windows.Forms.TextBox()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.pnlCommCheck = New System.Windows.Forms.Panel()
        Me.tblCmds = New System.Windows.Forms.TableLayoutPanel()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblIcon = New System.Windows.Forms.Label()
        Me.pnlSerialPort = New System.Windows.Forms.Panel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.cboPorts = New Infragistics.Win.UltraWinGrid.UltraCombo()
        Me.lblUnlock = New Infragistics.Win.Misc.UltraButton()
        Me.CtlCommEnabled1 = New ctlCommEnabled()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.pnlPropsTop.SuspendLayout()
        Me.pnlProps.SuspendLayout()
        Me.pnlModem.SuspendLayout()
        Me.pnlIP.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlCommCheck.SuspendLayout()
        Me.tblCmds.SuspendLayout()
        Me.pnlSerialPort.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.cboPorts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCommType)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblName)
        Me.SplitContainer2.Panel1MinSize = 86
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.cboComType)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtSiteName)
        Me.SplitContainer2.Size = New System.Drawing.Size(167, 43)
        Me.SplitContainer2.SplitterDistance = 86
        Me.SplitContainer2.TabIndex = 22
        '
        'lblCommType
        '
        Me.lblCommType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCommType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCommType.Location = New System.Drawing.Point(0, 20)
        Me.lblCommType.Name = "lblCommType"
        Me.lblCommType.Size = New System.Drawing.Size(86, 20)
        Me.lblCommType.TabIndex = 14
        Me.lblCommType.Text = "CTLS_COMMTYP_1667"
        Me.lblCommType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(86, 20)
        Me.lblName.TabIndex = 11
        Me.lblName.Text = "CTLA_NAME_1226"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboComType
        '
        Me.cboComType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboComType.FormattingEnabled = True
        Me.cboComType.Location = New System.Drawing.Point(0, 20)
        Me.cboComType.Name = "cboComType"
        Me.cboComType.Size = New System.Drawing.Size(77, 21)
        Me.cboComType.TabIndex = 4
        '
        'txtSiteName
        '
        Me.txtSiteName.BackColor = System.Drawing.Color.LightGray
        Me.txtSiteName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtSiteName.Location = New System.Drawing.Point(0, 0)
        Me.txtSiteName.Name = "txtSiteName"
        Me.txtSiteName.ReadOnly = True
        Me.txtSiteName.Size = New System.Drawing.Size(77, 20)
        Me.txtSiteName.TabIndex = 2
        Me.txtSiteName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "PortOverrides.png")
        Me.ImageList1.Images.SetKeyName(1, "Locked.png")
        Me.ImageList1.Images.SetKeyName(2, "Unlocked.png")
        '
        'pnlPropsTop
        '
        Me.pnlPropsTop.Controls.Add(Me.SplitContainer2)
        Me.pnlPropsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPropsTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlPropsTop.Name = "pnlPropsTop"
        Me.pnlPropsTop.Size = New System.Drawing.Size(167, 43)
        Me.pnlPropsTop.TabIndex = 19
        '
        'btnGetStatus
        '
        Me.btnGetStatus.AutoEllipsis = True
        Me.btnGetStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGetStatus.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnGetStatus.FlatAppearance.BorderSize = 2
        Me.btnGetStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGetStatus.Location = New System.Drawing.Point(37, 3)
        Me.btnGetStatus.Name = "btnGetStatus"
        Me.btnGetStatus.Size = New System.Drawing.Size(138, 25)
        Me.btnGetStatus.TabIndex = 24
        Me.btnGetStatus.Text = "CTLC_COMMCHE_1286"
        Me.ToolTip1.SetToolTip(Me.btnGetStatus, "CTLC_PERFORM_1287")
        '
        'btnSiteConnect
        '
        Me.btnSiteConnect.AutoEllipsis = True
        Me.btnSiteConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSiteConnect.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnSiteConnect.FlatAppearance.BorderSize = 2
        Me.btnSiteConnect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSiteConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSiteConnect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSiteConnect.Location = New System.Drawing.Point(37, 34)
        Me.btnSiteConnect.Name = "btnSiteConnect"
        Me.btnSiteConnect.Size = New System.Drawing.Size(138, 26)
        Me.btnSiteConnect.TabIndex = 25
        Me.btnSiteConnect.Text = "CTLC_COMMCHE_1286"
        Me.ToolTip1.SetToolTip(Me.btnSiteConnect, "CTLC_PERFORM_1287")
        '
        'pnlProps
        '
        Me.pnlProps.Controls.Add(Me.pnlModem)
        Me.pnlProps.Controls.Add(Me.pnlIP)
        Me.pnlProps.Controls.Add(Me.pnlCommCheck)
        Me.pnlProps.Controls.Add(Me.pnlSerialPort)
        Me.pnlProps.Controls.Add(Me.CtlCommEnabled1)
        Me.pnlProps.Controls.Add(Me.pnlPropsTop)
        Me.pnlProps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProps.Location = New System.Drawing.Point(0, 0)
        Me.pnlProps.Name = "pnlProps"
        Me.pnlProps.Size = New System.Drawing.Size(167, 265)
        Me.pnlProps.TabIndex = 12
        '
        'pnlModem
        '
        Me.pnlModem.Controls.Add(Me.txtPhoneNumber)
        Me.pnlModem.Controls.Add(Me.lblPhone)
        Me.pnlModem.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlModem.Location = New System.Drawing.Point(0, 113)
        Me.pnlModem.Name = "pnlModem"
        Me.pnlModem.Size = New System.Drawing.Size(167, 43)
        Me.pnlModem.TabIndex = 34
        '
        'txtPhoneNumber
        '
        Me.txtPhoneNumber.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPhoneNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhoneNumber.Location = New System.Drawing.Point(0, 20)
        Me.txtPhoneNumber.Name = "txtPhoneNumber"
        Me.txtPhoneNumber.Size = New System.Drawing.Size(167, 21)
        Me.txtPhoneNumber.TabIndex = 31
        Me.txtPhoneNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPhone
        '
        Me.lblPhone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPhone.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPhone.Location = New System.Drawing.Point(0, 0)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(167, 20)
        Me.lblPhone.TabIndex = 30
        Me.lblPhone.Text = "CTLS_PHONENU_1670"
        Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlIP
        '
        Me.pnlIP.Controls.Add(Me.SplitContainer1)
        Me.pnlIP.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIP.Location = New System.Drawing.Point(0, 67)
        Me.pnlIP.Name = "pnlIP"
        Me.pnlIP.Size = New System.Drawing.Size(167, 46)
        Me.pnlIP.TabIndex = 33
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblIPPort)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblIPAddress)
        Me.SplitContainer1.Panel1MinSize = 55
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtIPPort)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtIPAddress)
        Me.SplitContainer1.Size = New System.Drawing.Size(167, 43)
        Me.SplitContainer1.SplitterDistance = 86
        Me.SplitContainer1.TabIndex = 23
        '
        'lblIPPort
        '
        Me.lblIPPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIPPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIPPort.Location = New System.Drawing.Point(0, 20)
        Me.lblIPPort.Name = "lblIPPort"
        Me.lblIPPort.Size = New System.Drawing.Size(86, 20)
        Me.lblIPPort.TabIndex = 14
        Me.lblIPPort.Text = "Port:"
        Me.lblIPPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIPAddress
        '
        Me.lblIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIPAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIPAddress.Location = New System.Drawing.Point(0, 0)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(86, 20)
        Me.lblIPAddress.TabIndex = 11
        Me.lblIPAddress.Text = "IP:"
        Me.lblIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIPPort
        '
        Me.txtIPPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtIPPort.Location = New System.Drawing.Point(0, 20)
        Me.txtIPPort.Name = "txtIPPort"
        Me.txtIPPort.Size = New System.Drawing.Size(77, 20)
        Me.txtIPPort.TabIndex = 3
        '
        'txtIPAddress
        '
        Me.txtIPAddress.BackColor = System.Drawing.Color.White
        Me.txtIPAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtIPAddress.Location = New System.Drawing.Point(0, 0)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.ReadOnly = True
        Me.txtIPAddress.Size = New System.Drawing.Size(77, 20)
        Me.txtIPAddress.TabIndex = 2
        Me.txtIPAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlCommCheck
        '
        Me.pnlCommCheck.Controls.Add(Me.tblCmds)
        Me.pnlCommCheck.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommCheck.Location = New System.Drawing.Point(0, 175)
        Me.pnlCommCheck.Name = "pnlCommCheck"
        Me.pnlCommCheck.Size = New System.Drawing.Size(167, 66)
        Me.pnlCommCheck.TabIndex = 31
        '
        'tblCmds
        '
        Me.tblCmds.ColumnCount = 2
        Me.tblCmds.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tblCmds.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblCmds.Controls.Add(Me.btnDisconnect, 0, 1)
        Me.tblCmds.Controls.Add(Me.lblIcon, 0, 0)
        Me.tblCmds.Controls.Add(Me.btnGetStatus, 1, 0)
        Me.tblCmds.Controls.Add(Me.btnSiteConnect, 1, 1)
        Me.tblCmds.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tblCmds.Location = New System.Drawing.Point(0, 3)
        Me.tblCmds.Name = "tblCmds"
        Me.tblCmds.RowCount = 2
        Me.tblCmds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.tblCmds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.tblCmds.Size = New System.Drawing.Size(167, 63)
        Me.tblCmds.TabIndex = 25
        '
        'btnDisconnect
        '
        Me.btnDisconnect.AutoEllipsis = True
        Me.btnDisconnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDisconnect.FlatAppearance.BorderColor = System.Drawing.Color.MediumBlue
        Me.btnDisconnect.FlatAppearance.BorderSize = 2
        Me.btnDisconnect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnDisconnect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDisconnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisconnect.ImageIndex = 0
        Me.btnDisconnect.ImageList = Me.ImageList2
        Me.btnDisconnect.Location = New System.Drawing.Point(3, 34)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(28, 26)
        Me.btnDisconnect.TabIndex = 26
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "SiteConnetBlank.png")
        Me.ImageList2.Images.SetKeyName(1, "connect-icon.png")
        Me.ImageList2.Images.SetKeyName(2, "disconnect-icon.png")
        '
        'lblIcon
        '
        Me.lblIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIcon.Image = CType(resources.GetObject("lblIcon.Image"), System.Drawing.Image)
        Me.lblIcon.Location = New System.Drawing.Point(3, 0)
        Me.lblIcon.Name = "lblIcon"
        Me.lblIcon.Size = New System.Drawing.Size(28, 31)
        Me.lblIcon.TabIndex = 23
        '
        'pnlSerialPort
        '
        Me.pnlSerialPort.Controls.Add(Me.SplitContainer3)
        Me.pnlSerialPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSerialPort.Location = New System.Drawing.Point(0, 43)
        Me.pnlSerialPort.Name = "pnlSerialPort"
        Me.pnlSerialPort.Size = New System.Drawing.Size(167, 24)
        Me.pnlSerialPort.TabIndex = 28
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.lblPort)
        Me.SplitContainer3.Panel1MinSize = 45
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.cboPorts)
        Me.SplitContainer3.Panel2.Controls.Add(Me.lblUnlock)
        Me.SplitContainer3.Size = New System.Drawing.Size(167, 25)
        Me.SplitContainer3.SplitterDistance = 86
        Me.SplitContainer3.TabIndex = 24
        '
        'lblPort
        '
        Me.lblPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPort.Location = New System.Drawing.Point(0, 0)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(86, 20)
        Me.lblPort.TabIndex = 22
        Me.lblPort.Text = "CTLS_COMMPOR_1666"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPorts
        '
        Me.cboPorts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPorts.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPorts.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.[Default]
        Me.cboPorts.Location = New System.Drawing.Point(0, 0)
        Me.cboPorts.Name = "cboPorts"
        Me.cboPorts.Size = New System.Drawing.Size(77, 22)
        Me.cboPorts.TabIndex = 5
        '
        'lblUnlock
        '
        Me.lblUnlock.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance1.Image = 1
        Me.lblUnlock.Appearance = appearance1
        Me.lblUnlock.ImageList = Me.ImageList1
        Me.lblUnlock.Location = New System.Drawing.Point(55, 1)
        Me.lblUnlock.Name = "lblUnlock"
        Me.lblUnlock.Size = New System.Drawing.Size(22, 22)
        Me.lblUnlock.TabIndex = 6
        Me.lblUnlock.Visible = False
        '
        'CtlCommEnabled1
        '
        Me.CtlCommEnabled1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlCommEnabled1.Location = New System.Drawing.Point(0, 241)
        Me.CtlCommEnabled1.Name = "CtlCommEnabled1"
        Me.CtlCommEnabled1.SelectedObject = Nothing
        Me.CtlCommEnabled1.Size = New System.Drawing.Size(167, 24)
        Me.CtlCommEnabled1.TabIndex = 23
        '
        'ctlSiteGlobals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlProps)
        Me.Name = "ctlSiteGlobals"
        Me.Size = New System.Drawing.Size(167, 265)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.pnlPropsTop.ResumeLayout(False)
        Me.pnlProps.ResumeLayout(False)
        Me.pnlModem.ResumeLayout(False)
        Me.pnlModem.PerformLayout()
        Me.pnlIP.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlCommCheck.ResumeLayout(False)
        Me.tblCmds.ResumeLayout(False)
        Me.pnlSerialPort.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.cboPorts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblCommType As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtSiteName As System.Windows.Forms.TextBox
    Friend WithEvents CtlCommEnabled1 As ctlCommEnabled
    Friend WithEvents pnlPropsTop As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlProps As System.Windows.Forms.Panel
    Friend WithEvents cboComType As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSerialPort As System.Windows.Forms.Panel
    Friend WithEvents pnlCommCheck As System.Windows.Forms.Panel
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents btnGetStatus As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tblCmds As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSiteConnect As System.Windows.Forms.Button
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents pnlIP As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblIPPort As System.Windows.Forms.Label
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtIPPort As System.Windows.Forms.TextBox
    Friend WithEvents pnlModem As System.Windows.Forms.Panel
    Friend WithEvents txtPhoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents cboPorts As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblUnlock As Infragistics.Win.Misc.UltraButton
End Class
