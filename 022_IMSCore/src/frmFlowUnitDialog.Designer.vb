Partial Class frmFlowUnitDialog
	Inherits System.Windows.Forms.Form

#Region " Windows Forms Designer generated code "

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

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlowUnitDialog))
    Me.pnlBottom = New System.Windows.Forms.Panel
    Me.btnOK = New System.Windows.Forms.Button
    Me.Splitter6 = New System.Windows.Forms.Splitter
    Me.pnlTopBuffer = New System.Windows.Forms.Panel
    Me.pnlMiddle = New System.Windows.Forms.Panel
    Me.pnlValues = New System.Windows.Forms.Panel
    Me.pnlOptions = New System.Windows.Forms.Panel
    Me.lblCurrentUnits = New System.Windows.Forms.Label
    Me.cboFlowUnits = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.pnlMessage = New System.Windows.Forms.Panel
    Me.lblImage = New System.Windows.Forms.Label
    Me.lblTopMessage = New System.Windows.Forms.Label
    Me.pnlBottom.SuspendLayout()
    Me.pnlMiddle.SuspendLayout()
    Me.pnlValues.SuspendLayout()
    Me.pnlOptions.SuspendLayout()
    Me.pnlMessage.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlBottom
    '
    Me.pnlBottom.Controls.Add(Me.btnOK)
    Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlBottom.Location = New System.Drawing.Point(0, 255)
    Me.pnlBottom.Name = "pnlBottom"
    Me.pnlBottom.Size = New System.Drawing.Size(458, 56)
    Me.pnlBottom.TabIndex = 0
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Location = New System.Drawing.Point(344, 18)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(104, 24)
    Me.btnOK.TabIndex = 0
    Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
    '
    'Splitter6
    '
    Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
    Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Splitter6.Enabled = False
    Me.Splitter6.Location = New System.Drawing.Point(0, 250)
    Me.Splitter6.Name = "Splitter6"
    Me.Splitter6.Size = New System.Drawing.Size(458, 5)
    Me.Splitter6.TabIndex = 24
    Me.Splitter6.TabStop = False
    '
    'pnlTopBuffer
    '
    Me.pnlTopBuffer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.pnlTopBuffer.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlTopBuffer.Location = New System.Drawing.Point(0, 0)
    Me.pnlTopBuffer.Name = "pnlTopBuffer"
    Me.pnlTopBuffer.Size = New System.Drawing.Size(458, 16)
    Me.pnlTopBuffer.TabIndex = 25
    '
    'pnlMiddle
    '
    Me.pnlMiddle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.pnlMiddle.Controls.Add(Me.pnlValues)
    Me.pnlMiddle.Controls.Add(Me.Splitter1)
    Me.pnlMiddle.Controls.Add(Me.pnlMessage)
    Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlMiddle.Location = New System.Drawing.Point(0, 16)
    Me.pnlMiddle.Name = "pnlMiddle"
    Me.pnlMiddle.Size = New System.Drawing.Size(458, 234)
    Me.pnlMiddle.TabIndex = 27
    '
    'pnlValues
    '
    Me.pnlValues.Controls.Add(Me.pnlOptions)
    Me.pnlValues.Controls.Add(Me.Label1)
    Me.pnlValues.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlValues.Location = New System.Drawing.Point(0, 120)
    Me.pnlValues.Name = "pnlValues"
    Me.pnlValues.Size = New System.Drawing.Size(456, 112)
    Me.pnlValues.TabIndex = 26
    '
    'pnlOptions
    '
    Me.pnlOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlOptions.BackColor = System.Drawing.Color.LightSteelBlue
    Me.pnlOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.pnlOptions.Controls.Add(Me.lblCurrentUnits)
    Me.pnlOptions.Controls.Add(Me.cboFlowUnits)
    Me.pnlOptions.Location = New System.Drawing.Point(0, 44)
    Me.pnlOptions.Name = "pnlOptions"
    Me.pnlOptions.Size = New System.Drawing.Size(456, 32)
    Me.pnlOptions.TabIndex = 1
    '
    'lblCurrentUnits
    '
    Me.lblCurrentUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblCurrentUnits.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCurrentUnits.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblCurrentUnits.Location = New System.Drawing.Point(168, 7)
    Me.lblCurrentUnits.Name = "lblCurrentUnits"
    Me.lblCurrentUnits.Size = New System.Drawing.Size(128, 16)
    Me.lblCurrentUnits.TabIndex = 1
    Me.lblCurrentUnits.Text = GenericCommManager.I18n.GetString("CTLA_CURRENT_1211")
    Me.lblCurrentUnits.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'cboFlowUnits
    '
    Me.cboFlowUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboFlowUnits.Location = New System.Drawing.Point(312, 5)
    Me.cboFlowUnits.Name = "cboFlowUnits"
    Me.cboFlowUnits.Size = New System.Drawing.Size(136, 21)
    Me.cboFlowUnits.TabIndex = 0
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.Color.Gainsboro
    Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_ITALIC"), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(0, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(456, 24)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = GenericCommManager.I18n.GetString("FRMF_TOCHANG_1931")
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Splitter1
    '
    Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
    Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Splitter1.Enabled = False
    Me.Splitter1.Location = New System.Drawing.Point(0, 88)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(456, 5)
    Me.Splitter1.TabIndex = 25
    Me.Splitter1.TabStop = False
    '
    'pnlMessage
    '
    Me.pnlMessage.Controls.Add(Me.lblImage)
    Me.pnlMessage.Controls.Add(Me.lblTopMessage)
    Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlMessage.Location = New System.Drawing.Point(0, 0)
    Me.pnlMessage.Name = "pnlMessage"
    Me.pnlMessage.Size = New System.Drawing.Size(456, 88)
    Me.pnlMessage.TabIndex = 1
    '
    'lblImage
    '
    Me.lblImage.Image = CType(resources.GetObject("lblImage.Image"), System.Drawing.Image)
    Me.lblImage.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.lblImage.Location = New System.Drawing.Point(8, 14)
    Me.lblImage.Name = "lblImage"
    Me.lblImage.Size = New System.Drawing.Size(24, 42)
    Me.lblImage.TabIndex = 1
    '
    'lblTopMessage
    '
    Me.lblTopMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTopMessage.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTopMessage.Location = New System.Drawing.Point(40, 14)
    Me.lblTopMessage.Name = "lblTopMessage"
    Me.lblTopMessage.Size = New System.Drawing.Size(392, 64)
    Me.lblTopMessage.TabIndex = 0
    Me.lblTopMessage.Text = GenericCommManager.I18n.GetString("FRMF_THISVER_1932")
    '
    'frmFlowUnitDialog
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(458, 311)
    Me.ControlBox = False
    Me.Controls.Add(Me.pnlMiddle)
    Me.Controls.Add(Me.pnlTopBuffer)
    Me.Controls.Add(Me.Splitter6)
    Me.Controls.Add(Me.pnlBottom)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmFlowUnitDialog"
    Me.Text = GenericCommManager.I18n.GetString("FRMF_IMMSFLO_1933")
    Me.pnlBottom.ResumeLayout(False)
    Me.pnlMiddle.ResumeLayout(False)
    Me.pnlValues.ResumeLayout(False)
    Me.pnlOptions.ResumeLayout(False)
    Me.pnlMessage.ResumeLayout(False)
    Me.ResumeLayout(False)

	End Sub

#Region " Globally Declared UI Elements "

    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents pnlTopBuffer As System.Windows.Forms.Panel
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents lblTopMessage As System.Windows.Forms.Label
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlValues As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents cboFlowUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblCurrentUnits As System.Windows.Forms.Label
    Friend WithEvents lblImage As System.Windows.Forms.Label
#End Region

#End Region

End Class
