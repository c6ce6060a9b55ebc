Imports GenericCommManager

Partial Class ctlACCSensorSiteResponse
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

    Friend WithEvents lblSensor As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cboSensorType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSiteResp As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
    Public WithEvents cboDecAddress As System.Windows.Forms.ComboBox
    Friend WithEvents cboPort As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblSensor = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cboPort = New System.Windows.Forms.ComboBox()
        Me.cboDecAddress = New System.Windows.Forms.ComboBox()
        Me.cboLocation = New System.Windows.Forms.ComboBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cboSensorType = New System.Windows.Forms.ComboBox()
        Me.lblSiteResp = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSensor
        '
        Me.lblSensor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensor.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensor.Location = New System.Drawing.Point(0, 0)
        Me.lblSensor.Name = "lblSensor"
        Me.lblSensor.Size = New System.Drawing.Size(248, 22)
        Me.lblSensor.TabIndex = 0
        Me.lblSensor.Text = I18n.GetString("FRMG_SENSOR1_886")
        Me.lblSensor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cboPort)
        Me.Panel1.Controls.Add(Me.cboDecAddress)
        Me.Panel1.Controls.Add(Me.cboLocation)
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Controls.Add(Me.cboSensorType)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 22)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(248, 104)
        Me.Panel1.TabIndex = 1
        '
        'cboPort
        '
        Me.cboPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPort.Location = New System.Drawing.Point(0, 83)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(248, 21)
        Me.cboPort.TabIndex = 9
        Me.cboPort.Tag = "DecPort"
        '
        'cboDecAddress
        '
        Me.cboDecAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboDecAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecAddress.Location = New System.Drawing.Point(0, 62)
        Me.cboDecAddress.Name = "cboDecAddress"
        Me.cboDecAddress.Size = New System.Drawing.Size(248, 21)
        Me.cboDecAddress.TabIndex = 8
        Me.cboDecAddress.Tag = "DecAddress"
        '
        'cboLocation
        '
        Me.cboLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocation.Location = New System.Drawing.Point(0, 41)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(248, 21)
        Me.cboLocation.TabIndex = 5
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtName.Location = New System.Drawing.Point(0, 21)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(248, 20)
        Me.txtName.TabIndex = 4
        Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboSensorType
        '
        Me.cboSensorType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboSensorType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSensorType.Location = New System.Drawing.Point(0, 0)
        Me.cboSensorType.Name = "cboSensorType"
        Me.cboSensorType.Size = New System.Drawing.Size(248, 21)
        Me.cboSensorType.TabIndex = 0
        Me.cboSensorType.Tag = "SensorType"
        '
        'lblSiteResp
        '
        Me.lblSiteResp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSiteResp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSiteResp.Location = New System.Drawing.Point(0, 120)
        Me.lblSiteResp.Name = "lblSiteResp"
        Me.lblSiteResp.Size = New System.Drawing.Size(73, 23)
        Me.lblSiteResp.TabIndex = 3
        Me.lblSiteResp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlACCSensorSiteResponse
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblSiteResp)
        Me.Controls.Add(Me.lblSensor)
        Me.Name = "ctlACCSensorSiteResponse"
        Me.Size = New System.Drawing.Size(248, 126)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
