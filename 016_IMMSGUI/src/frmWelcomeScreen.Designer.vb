<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelcomeScreen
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents btnCopyright As System.Windows.Forms.Button
    Friend WithEvents lnkFenlazo As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlOuter As System.Windows.Forms.Panel
    Friend WithEvents txtBoxVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents pbxTitle As System.Windows.Forms.PictureBox
    Public WithEvents btnExit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWelcomeScreen))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlOuter = New System.Windows.Forms.Panel()
        Me.pbxTitle = New System.Windows.Forms.PictureBox()
        Me.txtBoxVersion = New System.Windows.Forms.TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnCopyright = New System.Windows.Forms.Button()
        Me.lnkFenlazo = New System.Windows.Forms.LinkLabel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.pnlOuter.SuspendLayout()
        CType(Me.pbxTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.Black
        Me.pnlMain.Controls.Add(Me.pnlOuter)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(427, 232)
        Me.pnlMain.TabIndex = 0
        '
        'pnlOuter
        '
        Me.pnlOuter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlOuter.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlOuter.BackgroundImage = My.Resources.Resources.SplashGradient3
        Me.pnlOuter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlOuter.Controls.Add(Me.pbxTitle)
        Me.pnlOuter.Controls.Add(Me.txtBoxVersion)
        Me.pnlOuter.Controls.Add(Me.btnExit)
        Me.pnlOuter.Controls.Add(Me.btnCopyright)
        Me.pnlOuter.Controls.Add(Me.lnkFenlazo)
        Me.pnlOuter.Controls.Add(Me.lblVersion)
        Me.pnlOuter.Controls.Add(Me.lblCopyright)
        Me.pnlOuter.Location = New System.Drawing.Point(1, 1)
        Me.pnlOuter.Name = "pnlOuter"
        Me.pnlOuter.Size = New System.Drawing.Size(425, 230)
        Me.pnlOuter.TabIndex = 3
        '
        'pbxTitle
        '
        Me.pbxTitle.BackColor = System.Drawing.Color.Transparent
        Me.pbxTitle.Location = New System.Drawing.Point(354, 30)
        Me.pbxTitle.Name = "pbxTitle"
        Me.pbxTitle.Size = New System.Drawing.Size(41, 33)
        Me.pbxTitle.TabIndex = 102
        Me.pbxTitle.TabStop = False
        Me.pbxTitle.Visible = False
        '
        'txtBoxVersion
        '
        Me.txtBoxVersion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtBoxVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxVersion.Location = New System.Drawing.Point(293, 179)
        Me.txtBoxVersion.Name = "txtBoxVersion"
        Me.txtBoxVersion.Size = New System.Drawing.Size(100, 13)
        Me.txtBoxVersion.TabIndex = 101
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(315, 204)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(80, 21)
        Me.btnExit.TabIndex = 100
        Me.btnExit.Text = "FRMD_EXIT_160"
        Me.btnExit.Visible = False
        '
        'btnCopyright
        '
        Me.btnCopyright.BackColor = System.Drawing.Color.Transparent
        Me.btnCopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyright.Location = New System.Drawing.Point(232, 152)
        Me.btnCopyright.Name = "btnCopyright"
        Me.btnCopyright.Size = New System.Drawing.Size(96, 21)
        Me.btnCopyright.TabIndex = 90
        Me.btnCopyright.Text = "FRMW_COPYRIG_1079"
        Me.btnCopyright.UseVisualStyleBackColor = False
        Me.btnCopyright.Visible = False
        '
        'lnkFenlazo
        '
        Me.lnkFenlazo.BackColor = System.Drawing.Color.Transparent
        Me.lnkFenlazo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkFenlazo.Location = New System.Drawing.Point(89, 156)
        Me.lnkFenlazo.Name = "lnkFenlazo"
        Me.lnkFenlazo.Size = New System.Drawing.Size(138, 16)
        Me.lnkFenlazo.TabIndex = 97
        Me.lnkFenlazo.TabStop = True
        Me.lnkFenlazo.Text = "www.vendor.example"
        Me.lnkFenlazo.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(237, 179)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(132, 13)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "FRMG_VERSION_971"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCopyright
        '
        Me.lblCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.Location = New System.Drawing.Point(35, 179)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(143, 13)
        Me.lblCopyright.TabIndex = 1
        Me.lblCopyright.Text = "FRMW_HUNTERI_1080"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmWelcomeScreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(427, 232)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWelcomeScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRMW_HUNTERI_1081"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlOuter.ResumeLayout(False)
        Me.pnlOuter.PerformLayout()
        CType(Me.pbxTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
