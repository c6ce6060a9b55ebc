Option Compare Text
Option Explicit On

Imports GenericCommManager

Partial Class ctl7DayOnOff
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblThu As System.Windows.Forms.Label
    Friend WithEvents lblWed As System.Windows.Forms.Label
    Friend WithEvents lblTue As System.Windows.Forms.Label
    Friend WithEvents lblMon As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblSun As System.Windows.Forms.Label
    Friend WithEvents lblSat As System.Windows.Forms.Label
    Friend WithEvents lblMonVal As System.Windows.Forms.Label
    Friend WithEvents lblTueVal As System.Windows.Forms.Label
    Friend WithEvents lblWedVal As System.Windows.Forms.Label
    Friend WithEvents lblThuVal As System.Windows.Forms.Label
    Friend WithEvents lblFriVal As System.Windows.Forms.Label
    Friend WithEvents lblSatVal As System.Windows.Forms.Label
    Friend WithEvents lblSunVal As System.Windows.Forms.Label
    Friend WithEvents lblFriday As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctl7DayOnOff))
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblFriVal = New System.Windows.Forms.Label
        Me.lblThuVal = New System.Windows.Forms.Label
        Me.lblWedVal = New System.Windows.Forms.Label
        Me.lblTueVal = New System.Windows.Forms.Label
        Me.lblMonVal = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSun = New System.Windows.Forms.Label
        Me.lblSat = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblFriday = New System.Windows.Forms.Label
        Me.lblThu = New System.Windows.Forms.Label
        Me.lblWed = New System.Windows.Forms.Label
        Me.lblTue = New System.Windows.Forms.Label
        Me.lblMon = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblSunVal = New System.Windows.Forms.Label
        Me.lblSatVal = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblFriVal)
        Me.Panel3.Controls.Add(Me.lblThuVal)
        Me.Panel3.Controls.Add(Me.lblWedVal)
        Me.Panel3.Controls.Add(Me.lblTueVal)
        Me.Panel3.Controls.Add(Me.lblMonVal)
        Me.Panel3.Location = New System.Drawing.Point(8, 29)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(160, 24)
        Me.Panel3.TabIndex = 5
        '
        'lblFriVal
        '
        Me.lblFriVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFriVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFriVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFriVal.Location = New System.Drawing.Point(128, 0)
        Me.lblFriVal.Name = "lblFriVal"
        Me.lblFriVal.Size = New System.Drawing.Size(32, 24)
        Me.lblFriVal.TabIndex = 5
        Me.lblFriVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblFriVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThuVal
        '
        Me.lblThuVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblThuVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblThuVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThuVal.Location = New System.Drawing.Point(96, 0)
        Me.lblThuVal.Name = "lblThuVal"
        Me.lblThuVal.Size = New System.Drawing.Size(32, 24)
        Me.lblThuVal.TabIndex = 4
        Me.lblThuVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblThuVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWedVal
        '
        Me.lblWedVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWedVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblWedVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWedVal.Location = New System.Drawing.Point(64, 0)
        Me.lblWedVal.Name = "lblWedVal"
        Me.lblWedVal.Size = New System.Drawing.Size(32, 24)
        Me.lblWedVal.TabIndex = 3
        Me.lblWedVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblWedVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTueVal
        '
        Me.lblTueVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTueVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTueVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTueVal.Location = New System.Drawing.Point(32, 0)
        Me.lblTueVal.Name = "lblTueVal"
        Me.lblTueVal.Size = New System.Drawing.Size(32, 24)
        Me.lblTueVal.TabIndex = 2
        Me.lblTueVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblTueVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMonVal
        '
        Me.lblMonVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMonVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMonVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonVal.Location = New System.Drawing.Point(0, 0)
        Me.lblMonVal.Name = "lblMonVal"
        Me.lblMonVal.Size = New System.Drawing.Size(32, 24)
        Me.lblMonVal.TabIndex = 1
        Me.lblMonVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblMonVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblSun)
        Me.Panel2.Controls.Add(Me.lblSat)
        Me.Panel2.Location = New System.Drawing.Point(56, 53)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(64, 24)
        Me.Panel2.TabIndex = 4
        '
        'lblSun
        '
        Me.lblSun.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSun.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSun.Location = New System.Drawing.Point(32, 0)
        Me.lblSun.Name = "lblSun"
        Me.lblSun.Size = New System.Drawing.Size(32, 24)
        Me.lblSun.TabIndex = 1
        Me.lblSun.Text = I18n.GetString("FORM_SUN_81")
        Me.lblSun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSat
        '
        Me.lblSat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSat.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSat.Location = New System.Drawing.Point(0, 0)
        Me.lblSat.Name = "lblSat"
        Me.lblSat.Size = New System.Drawing.Size(32, 24)
        Me.lblSat.TabIndex = 0
        Me.lblSat.Text = I18n.GetString("FORM_SAT_76")
        Me.lblSat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblFriday)
        Me.Panel1.Controls.Add(Me.lblThu)
        Me.Panel1.Controls.Add(Me.lblWed)
        Me.Panel1.Controls.Add(Me.lblTue)
        Me.Panel1.Controls.Add(Me.lblMon)
        Me.Panel1.Location = New System.Drawing.Point(8, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 24)
        Me.Panel1.TabIndex = 3
        '
        'lblFriday
        '
        Me.lblFriday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFriday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFriday.Location = New System.Drawing.Point(128, 0)
        Me.lblFriday.Name = "lblFriday"
        Me.lblFriday.Size = New System.Drawing.Size(32, 24)
        Me.lblFriday.TabIndex = 5
        Me.lblFriday.Text = I18n.GetString("CTL7_FRI_2080")
        Me.lblFriday.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThu
        '
        Me.lblThu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThu.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblThu.Location = New System.Drawing.Point(96, 0)
        Me.lblThu.Name = "lblThu"
        Me.lblThu.Size = New System.Drawing.Size(32, 24)
        Me.lblThu.TabIndex = 4
        Me.lblThu.Text = I18n.GetString("FORM_THU_77")
        Me.lblThu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWed
        '
        Me.lblWed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWed.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblWed.Location = New System.Drawing.Point(64, 0)
        Me.lblWed.Name = "lblWed"
        Me.lblWed.Size = New System.Drawing.Size(32, 24)
        Me.lblWed.TabIndex = 3
        Me.lblWed.Text = I18n.GetString("FORM_WED_78")
        Me.lblWed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTue
        '
        Me.lblTue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTue.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTue.Location = New System.Drawing.Point(32, 0)
        Me.lblTue.Name = "lblTue"
        Me.lblTue.Size = New System.Drawing.Size(32, 24)
        Me.lblTue.TabIndex = 2
        Me.lblTue.Text = I18n.GetString("FORM_TUE_79")
        Me.lblTue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMon
        '
        Me.lblMon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMon.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMon.Location = New System.Drawing.Point(0, 0)
        Me.lblMon.Name = "lblMon"
        Me.lblMon.Size = New System.Drawing.Size(32, 24)
        Me.lblMon.TabIndex = 1
        Me.lblMon.Text = I18n.GetString("FORM_MON_80")
        Me.lblMon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblSunVal)
        Me.Panel4.Controls.Add(Me.lblSatVal)
        Me.Panel4.Location = New System.Drawing.Point(56, 77)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(64, 24)
        Me.Panel4.TabIndex = 6
        '
        'lblSunVal
        '
        Me.lblSunVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSunVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSunVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunVal.Location = New System.Drawing.Point(32, 0)
        Me.lblSunVal.Name = "lblSunVal"
        Me.lblSunVal.Size = New System.Drawing.Size(32, 24)
        Me.lblSunVal.TabIndex = 3
        Me.lblSunVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblSunVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSatVal
        '
        Me.lblSatVal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSatVal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSatVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSatVal.Location = New System.Drawing.Point(0, 0)
        Me.lblSatVal.Name = "lblSatVal"
        Me.lblSatVal.Size = New System.Drawing.Size(32, 24)
        Me.lblSatVal.TabIndex = 2
        Me.lblSatVal.Text = I18n.GetString("CTL7_Y_2078")
        Me.lblSatVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "waterday.ico")
        Me.ImageList1.Images.SetKeyName(1, "NoWaterDay.ico")
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ImageIndex = 0
        Me.Label1.ImageList = Me.ImageList1
        Me.Label1.Location = New System.Drawing.Point(8, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 22)
        Me.Label1.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.ImageIndex = 0
        Me.Label2.Location = New System.Drawing.Point(40, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 22)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = I18n.GetString("CTL7_INDICAT_1205")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.ImageIndex = 1
        Me.Label3.ImageList = Me.ImageList1
        Me.Label3.Location = New System.Drawing.Point(8, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 22)
        Me.Label3.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.ImageIndex = 0
        Me.Label4.Location = New System.Drawing.Point(40, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 22)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = I18n.GetString("CTL7_INDICAT_1206")
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctl7DayOnOff
        '
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ctl7DayOnOff"
        Me.Size = New System.Drawing.Size(176, 154)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
