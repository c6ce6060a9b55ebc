Option Strict Off
Option Explicit On
Partial Class frmLoginMonsta
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoginMonsta))
        Me.lblPassword = New System.Windows.Forms.Label
        Me.btnPasswordHint = New System.Windows.Forms.Button
        Me.pnlManager = New System.Windows.Forms.Panel
        Me.Splitter9 = New System.Windows.Forms.Splitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblOutput = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkAutoLogin = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlPassword = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lblhint = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblRetype = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblNewOrEnterPass = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.txtretype = New System.Windows.Forms.TextBox
        Me.txtnew = New System.Windows.Forms.TextBox
        Me.lblUserType = New System.Windows.Forms.Label
        Me.txthint = New System.Windows.Forms.TextBox
        Me.pnlManager.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlPassword.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(16, 16)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(100, 23)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = GenericCommManager.I18n.GetString("FRML_ENTERPA_981")
        '
        'btnPasswordHint
        '
        Me.btnPasswordHint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPasswordHint.Location = New System.Drawing.Point(248, 8)
        Me.btnPasswordHint.Name = "btnPasswordHint"
        Me.btnPasswordHint.Size = New System.Drawing.Size(144, 23)
        Me.btnPasswordHint.TabIndex = 3
        Me.btnPasswordHint.Text = GenericCommManager.I18n.GetString("FRML_PASSWOR_982")
        '
        'pnlManager
        '
        Me.pnlManager.Controls.Add(Me.Splitter9)
        Me.pnlManager.Controls.Add(Me.Panel4)
        Me.pnlManager.Controls.Add(Me.pnlPassword)
        Me.pnlManager.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlManager.Location = New System.Drawing.Point(0, 0)
        Me.pnlManager.Name = "pnlManager"
        Me.pnlManager.Size = New System.Drawing.Size(402, 244)
        Me.pnlManager.TabIndex = 3
        '
        'Splitter9
        '
        Me.Splitter9.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter9.Enabled = False
        Me.Splitter9.Location = New System.Drawing.Point(0, 167)
        Me.Splitter9.Name = "Splitter9"
        Me.Splitter9.Size = New System.Drawing.Size(402, 5)
        Me.Splitter9.TabIndex = 35
        Me.Splitter9.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblOutput)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.chkAutoLogin)
        Me.Panel4.Controls.Add(Me.btnOK)
        Me.Panel4.Controls.Add(Me.btnClear)
        Me.Panel4.Controls.Add(Me.btnCancel)
        Me.Panel4.Controls.Add(Me.btnPasswordHint)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 172)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(402, 72)
        Me.Panel4.TabIndex = 34
        '
        'lblOutput
        '
        Me.lblOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOutput.Location = New System.Drawing.Point(4, 10)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(241, 19)
        Me.lblOutput.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(8, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 32)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = GenericCommManager.I18n.GetString("FRML_CLEARIM_983")
        '
        'chkAutoLogin
        '
        Me.chkAutoLogin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoLogin.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAutoLogin.Location = New System.Drawing.Point(8, 40)
        Me.chkAutoLogin.Name = "chkAutoLogin"
        Me.chkAutoLogin.Size = New System.Drawing.Size(112, 24)
        Me.chkAutoLogin.TabIndex = 7
        Me.chkAutoLogin.TabStop = False
        Me.chkAutoLogin.Text = GenericCommManager.I18n.GetString("FRML_IGNOREP_984")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(248, 40)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(136, 40)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(96, 23)
        Me.btnClear.TabIndex = 6
        Me.btnClear.Text = GenericCommManager.I18n.GetString("FRML_RESETPA_985")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(320, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'pnlPassword
        '
        Me.pnlPassword.Controls.Add(Me.Splitter2)
        Me.pnlPassword.Controls.Add(Me.Splitter4)
        Me.pnlPassword.Controls.Add(Me.pnlLeft)
        Me.pnlPassword.Controls.Add(Me.txtretype)
        Me.pnlPassword.Controls.Add(Me.txtnew)
        Me.pnlPassword.Controls.Add(Me.lblUserType)
        Me.pnlPassword.Controls.Add(Me.txthint)
        Me.pnlPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPassword.Location = New System.Drawing.Point(0, 0)
        Me.pnlPassword.Name = "pnlPassword"
        Me.pnlPassword.Size = New System.Drawing.Size(402, 244)
        Me.pnlPassword.TabIndex = 11
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(101, 24)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(301, 5)
        Me.Splitter2.TabIndex = 34
        Me.Splitter2.TabStop = False
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Location = New System.Drawing.Point(96, 24)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 220)
        Me.Splitter4.TabIndex = 14
        Me.Splitter4.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.lblhint)
        Me.pnlLeft.Controls.Add(Me.Panel3)
        Me.pnlLeft.Controls.Add(Me.lblRetype)
        Me.pnlLeft.Controls.Add(Me.Panel2)
        Me.pnlLeft.Controls.Add(Me.lblNewOrEnterPass)
        Me.pnlLeft.Controls.Add(Me.Panel1)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 24)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(96, 220)
        Me.pnlLeft.TabIndex = 9
        '
        'lblhint
        '
        Me.lblhint.BackColor = System.Drawing.Color.Gainsboro
        Me.lblhint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblhint.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblhint.Location = New System.Drawing.Point(0, 104)
        Me.lblhint.Name = "lblhint"
        Me.lblhint.Size = New System.Drawing.Size(96, 25)
        Me.lblhint.TabIndex = 18
        Me.lblhint.Text = GenericCommManager.I18n.GetString("FRML_PASSWOR_982")
        Me.lblhint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 87)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(96, 17)
        Me.Panel3.TabIndex = 17
        '
        'lblRetype
        '
        Me.lblRetype.BackColor = System.Drawing.Color.Gainsboro
        Me.lblRetype.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRetype.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRetype.Location = New System.Drawing.Point(0, 61)
        Me.lblRetype.Name = "lblRetype"
        Me.lblRetype.Size = New System.Drawing.Size(96, 26)
        Me.lblRetype.TabIndex = 16
        Me.lblRetype.Text = GenericCommManager.I18n.GetString("FRML_RETYPEP_986")
        Me.lblRetype.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 44)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(96, 17)
        Me.Panel2.TabIndex = 10
        '
        'lblNewOrEnterPass
        '
        Me.lblNewOrEnterPass.BackColor = System.Drawing.Color.Gainsboro
        Me.lblNewOrEnterPass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNewOrEnterPass.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNewOrEnterPass.Location = New System.Drawing.Point(0, 18)
        Me.lblNewOrEnterPass.Name = "lblNewOrEnterPass"
        Me.lblNewOrEnterPass.Size = New System.Drawing.Size(96, 26)
        Me.lblNewOrEnterPass.TabIndex = 9
        Me.lblNewOrEnterPass.Text = GenericCommManager.I18n.GetString("FRML_PASSWOR_987")
        Me.lblNewOrEnterPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Splitter3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(96, 18)
        Me.Panel1.TabIndex = 8
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(96, 5)
        Me.Splitter3.TabIndex = 35
        Me.Splitter3.TabStop = False
        '
        'txtretype
        '
        Me.txtretype.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtretype.Location = New System.Drawing.Point(107, 89)
        Me.txtretype.MaxLength = 13
        Me.txtretype.Name = "txtretype"
        Me.txtretype.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtretype.Size = New System.Drawing.Size(288, 20)
        Me.txtretype.TabIndex = 1
        '
        'txtnew
        '
        Me.txtnew.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtnew.Location = New System.Drawing.Point(107, 44)
        Me.txtnew.MaxLength = 13
        Me.txtnew.Name = "txtnew"
        Me.txtnew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtnew.Size = New System.Drawing.Size(288, 20)
        Me.txtnew.TabIndex = 0
        '
        'lblUserType
        '
        Me.lblUserType.BackColor = System.Drawing.Color.Gainsboro
        Me.lblUserType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUserType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_ITALIC"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserType.Location = New System.Drawing.Point(0, 0)
        Me.lblUserType.Name = "lblUserType"
        Me.lblUserType.Size = New System.Drawing.Size(402, 24)
        Me.lblUserType.TabIndex = 8
        Me.lblUserType.Text = GenericCommManager.I18n.GetString("FRML_LEAVEEN_988")
        Me.lblUserType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txthint
        '
        Me.txthint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txthint.Location = New System.Drawing.Point(107, 133)
        Me.txthint.MaxLength = 100
        Me.txthint.Name = "txthint"
        Me.txthint.Size = New System.Drawing.Size(288, 20)
        Me.txthint.TabIndex = 2
        '
        'frmLoginMonsta
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(402, 244)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlManager)
        Me.Controls.Add(Me.lblPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLoginMonsta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRML_IMMSLOG_989")
        Me.pnlManager.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlPassword.ResumeLayout(False)
        Me.pnlPassword.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents btnPasswordHint As System.Windows.Forms.Button
    Friend WithEvents pnlManager As System.Windows.Forms.Panel
    Friend WithEvents txtnew As System.Windows.Forms.TextBox
    Friend WithEvents txtretype As System.Windows.Forms.TextBox
    Friend WithEvents txthint As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkAutoLogin As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlPassword As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblNewOrEnterPass As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblRetype As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblhint As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter9 As System.Windows.Forms.Splitter
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents lblUserType As System.Windows.Forms.Label
#End Region
End Class
