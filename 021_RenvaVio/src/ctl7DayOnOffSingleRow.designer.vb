Imports GenericCommManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctl7DayOnOffSingleRow

#Region " !!!!!!!!!!!!!!!!!!!  D I S P O S E  !!!!!!!!!!!!!!!!!!! "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

#End Region

#Region " controls "

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblSun As System.Windows.Forms.Label
    Friend WithEvents lblSunVal As System.Windows.Forms.Label
    Friend WithEvents lblMonVal As System.Windows.Forms.Label
    Friend WithEvents lblMon As System.Windows.Forms.Label
    Friend WithEvents lblTue As System.Windows.Forms.Label
    Friend WithEvents lblWed As System.Windows.Forms.Label
    Friend WithEvents lblThu As System.Windows.Forms.Label
    Friend WithEvents lblFriday As System.Windows.Forms.Label
    Friend WithEvents lblSat As System.Windows.Forms.Label
    Friend WithEvents lblTueVal As System.Windows.Forms.Label
    Friend WithEvents lblWedVal As System.Windows.Forms.Label
    Friend WithEvents lblThuVal As System.Windows.Forms.Label
    Friend WithEvents lblFriVal As System.Windows.Forms.Label
    Friend WithEvents lblSatVal As System.Windows.Forms.Label

#End Region

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.lblSunVal = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.lblSun = New System.Windows.Forms.Label
		Me.lblMonVal = New System.Windows.Forms.Label
		Me.lblMon = New System.Windows.Forms.Label
		Me.lblTue = New System.Windows.Forms.Label
		Me.lblWed = New System.Windows.Forms.Label
		Me.lblThu = New System.Windows.Forms.Label
		Me.lblFriday = New System.Windows.Forms.Label
		Me.lblSat = New System.Windows.Forms.Label
		Me.lblTueVal = New System.Windows.Forms.Label
		Me.lblWedVal = New System.Windows.Forms.Label
		Me.lblThuVal = New System.Windows.Forms.Label
		Me.lblFriVal = New System.Windows.Forms.Label
		Me.lblSatVal = New System.Windows.Forms.Label
		Me.Panel3.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel3
		'
		Me.Panel3.Controls.Add(Me.lblSatVal)
		Me.Panel3.Controls.Add(Me.lblFriVal)
		Me.Panel3.Controls.Add(Me.lblThuVal)
		Me.Panel3.Controls.Add(Me.lblWedVal)
		Me.Panel3.Controls.Add(Me.lblTueVal)
		Me.Panel3.Controls.Add(Me.lblMonVal)
		Me.Panel3.Controls.Add(Me.lblSunVal)
		Me.Panel3.Location = New System.Drawing.Point(2, 26)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(225, 26)
		Me.Panel3.TabIndex = 5
		'
		'lblSunVal
		'
		Me.lblSunVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblSunVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblSunVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSunVal.Location = New System.Drawing.Point(0, 0)
		Me.lblSunVal.Name = "lblSunVal"
		Me.lblSunVal.Size = New System.Drawing.Size(32, 26)
		Me.lblSunVal.TabIndex = 13
		Me.lblSunVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblSunVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.lblSat)
		Me.Panel1.Controls.Add(Me.lblFriday)
		Me.Panel1.Controls.Add(Me.lblThu)
		Me.Panel1.Controls.Add(Me.lblWed)
		Me.Panel1.Controls.Add(Me.lblTue)
		Me.Panel1.Controls.Add(Me.lblMon)
		Me.Panel1.Controls.Add(Me.lblSun)
		Me.Panel1.Location = New System.Drawing.Point(2, 2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(224, 26)
		Me.Panel1.TabIndex = 3
		'
		'lblSun
		'
		Me.lblSun.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblSun.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblSun.Location = New System.Drawing.Point(0, 0)
		Me.lblSun.Name = "lblSun"
		Me.lblSun.Size = New System.Drawing.Size(32, 26)
		Me.lblSun.TabIndex = 12
		Me.lblSun.Text = I18n.GetString("FORM_SUN_81")
		Me.lblSun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblMonVal
		'
		Me.lblMonVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblMonVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblMonVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMonVal.Location = New System.Drawing.Point(32, 0)
		Me.lblMonVal.Name = "lblMonVal"
		Me.lblMonVal.Size = New System.Drawing.Size(32, 26)
		Me.lblMonVal.TabIndex = 15
		Me.lblMonVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblMonVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblMon
		'
		Me.lblMon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblMon.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblMon.Location = New System.Drawing.Point(32, 0)
		Me.lblMon.Name = "lblMon"
		Me.lblMon.Size = New System.Drawing.Size(32, 26)
		Me.lblMon.TabIndex = 14
		Me.lblMon.Text = I18n.GetString("FORM_MON_80")
		Me.lblMon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblTue
		'
		Me.lblTue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblTue.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblTue.Location = New System.Drawing.Point(64, 0)
		Me.lblTue.Name = "lblTue"
		Me.lblTue.Size = New System.Drawing.Size(32, 26)
		Me.lblTue.TabIndex = 15
		Me.lblTue.Text = I18n.GetString("FORM_TUE_79")
		Me.lblTue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblWed
		'
		Me.lblWed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblWed.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblWed.Location = New System.Drawing.Point(96, 0)
		Me.lblWed.Name = "lblWed"
		Me.lblWed.Size = New System.Drawing.Size(32, 26)
		Me.lblWed.TabIndex = 16
		Me.lblWed.Text = I18n.GetString("FORM_WED_78")
		Me.lblWed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblThu
		'
		Me.lblThu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblThu.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblThu.Location = New System.Drawing.Point(128, 0)
		Me.lblThu.Name = "lblThu"
		Me.lblThu.Size = New System.Drawing.Size(32, 26)
		Me.lblThu.TabIndex = 17
		Me.lblThu.Text = I18n.GetString("FORM_THU_77")
		Me.lblThu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblFriday
		'
		Me.lblFriday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblFriday.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblFriday.Location = New System.Drawing.Point(160, 0)
		Me.lblFriday.Name = "lblFriday"
		Me.lblFriday.Size = New System.Drawing.Size(32, 26)
		Me.lblFriday.TabIndex = 18
		Me.lblFriday.Text = I18n.GetString("CTL7_FRI_2080")
		Me.lblFriday.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblSat
		'
		Me.lblSat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblSat.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblSat.Location = New System.Drawing.Point(192, 0)
		Me.lblSat.Name = "lblSat"
		Me.lblSat.Size = New System.Drawing.Size(32, 26)
		Me.lblSat.TabIndex = 19
		Me.lblSat.Text = I18n.GetString("FORM_SAT_76")
		Me.lblSat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblTueVal
		'
		Me.lblTueVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblTueVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblTueVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTueVal.Location = New System.Drawing.Point(64, 0)
		Me.lblTueVal.Name = "lblTueVal"
		Me.lblTueVal.Size = New System.Drawing.Size(32, 26)
		Me.lblTueVal.TabIndex = 16
		Me.lblTueVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblTueVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblWedVal
		'
		Me.lblWedVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblWedVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblWedVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblWedVal.Location = New System.Drawing.Point(96, 0)
		Me.lblWedVal.Name = "lblWedVal"
		Me.lblWedVal.Size = New System.Drawing.Size(32, 26)
		Me.lblWedVal.TabIndex = 17
		Me.lblWedVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblWedVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblThuVal
		'
		Me.lblThuVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblThuVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblThuVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblThuVal.Location = New System.Drawing.Point(128, 0)
		Me.lblThuVal.Name = "lblThuVal"
		Me.lblThuVal.Size = New System.Drawing.Size(32, 26)
		Me.lblThuVal.TabIndex = 18
		Me.lblThuVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblThuVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblFriVal
		'
		Me.lblFriVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblFriVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblFriVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFriVal.Location = New System.Drawing.Point(160, 0)
		Me.lblFriVal.Name = "lblFriVal"
		Me.lblFriVal.Size = New System.Drawing.Size(32, 26)
		Me.lblFriVal.TabIndex = 19
		Me.lblFriVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblFriVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblSatVal
		'
		Me.lblSatVal.BackColor = System.Drawing.Color.LightSteelBlue
		Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblSatVal.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblSatVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSatVal.Location = New System.Drawing.Point(192, 0)
		Me.lblSatVal.Name = "lblSatVal"
		Me.lblSatVal.Size = New System.Drawing.Size(32, 26)
		Me.lblSatVal.TabIndex = 20
		Me.lblSatVal.Text = I18n.GetString("CTL7_Y_2078")
		Me.lblSatVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ctl7DayOnOffSingleRow
		'
		Me.Controls.Add(Me.Panel3)
		Me.Controls.Add(Me.Panel1)
		Me.Name = "ctl7DayOnOffSingleRow"
		Me.Size = New System.Drawing.Size(230, 55)
		Me.Panel3.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
