Partial Public Class ctlWaterDays

    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents lblSaturday As System.Windows.Forms.Label
    Friend WithEvents lblFriday As System.Windows.Forms.Label
    Friend WithEvents lblThursday As System.Windows.Forms.Label
    Friend WithEvents lblWednesday As System.Windows.Forms.Label
    Friend WithEvents lblTuesday As System.Windows.Forms.Label
    Friend WithEvents lblMonday As System.Windows.Forms.Label
    Friend WithEvents lblSunday As System.Windows.Forms.Label
    Friend WithEvents panDays As System.Windows.Forms.Panel
    Friend WithEvents lblWaterType As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.panDays = New System.Windows.Forms.Panel
        Me.lblSaturday = New System.Windows.Forms.Label
        Me.lblFriday = New System.Windows.Forms.Label
        Me.lblThursday = New System.Windows.Forms.Label
        Me.lblWednesday = New System.Windows.Forms.Label
        Me.lblTuesday = New System.Windows.Forms.Label
        Me.lblMonday = New System.Windows.Forms.Label
        Me.lblSunday = New System.Windows.Forms.Label
        Me.lblWaterType = New System.Windows.Forms.Label
        Me.panDays.SuspendLayout()
        Me.SuspendLayout()
        '
        'panDays
        '
        Me.panDays.Controls.Add(Me.lblSaturday)
        Me.panDays.Controls.Add(Me.lblFriday)
        Me.panDays.Controls.Add(Me.lblThursday)
        Me.panDays.Controls.Add(Me.lblWednesday)
        Me.panDays.Controls.Add(Me.lblTuesday)
        Me.panDays.Controls.Add(Me.lblMonday)
        Me.panDays.Controls.Add(Me.lblSunday)
        Me.panDays.Location = New System.Drawing.Point(16, 8)
        Me.panDays.Name = "panDays"
        Me.panDays.Size = New System.Drawing.Size(85, 16)
        Me.panDays.TabIndex = 0
        '
        'lblSaturday
        '
        Me.lblSaturday.BackColor = System.Drawing.Color.LightGreen
        Me.lblSaturday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSaturday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSaturday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaturday.Location = New System.Drawing.Point(72, 0)
        Me.lblSaturday.Name = "lblSaturday"
        Me.lblSaturday.Size = New System.Drawing.Size(12, 16)
        Me.lblSaturday.TabIndex = 15
        Me.lblSaturday.Text = GenericCommManager.I18n.GetString("CTLW_S_2195")
        '
        'lblFriday
        '
        Me.lblFriday.BackColor = System.Drawing.Color.LightGreen
        Me.lblFriday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFriday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFriday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFriday.Location = New System.Drawing.Point(60, 0)
        Me.lblFriday.Name = "lblFriday"
        Me.lblFriday.Size = New System.Drawing.Size(12, 16)
        Me.lblFriday.TabIndex = 14
        Me.lblFriday.Text = GenericCommManager.I18n.GetString("FRMG_F_950")
        '
        'lblThursday
        '
        Me.lblThursday.BackColor = System.Drawing.Color.LightGreen
        Me.lblThursday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThursday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblThursday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThursday.Location = New System.Drawing.Point(48, 0)
        Me.lblThursday.Name = "lblThursday"
        Me.lblThursday.Size = New System.Drawing.Size(12, 16)
        Me.lblThursday.TabIndex = 13
        Me.lblThursday.Text = GenericCommManager.I18n.GetString("CTLW_T_2197")
        '
        'lblWednesday
        '
        Me.lblWednesday.BackColor = System.Drawing.Color.LightGreen
        Me.lblWednesday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWednesday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblWednesday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWednesday.Location = New System.Drawing.Point(36, 0)
        Me.lblWednesday.Name = "lblWednesday"
        Me.lblWednesday.Size = New System.Drawing.Size(12, 16)
        Me.lblWednesday.TabIndex = 12
        Me.lblWednesday.Text = GenericCommManager.I18n.GetString("CTLW_W_2198")
        '
        'lblTuesday
        '
        Me.lblTuesday.BackColor = System.Drawing.Color.LightGreen
        Me.lblTuesday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTuesday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTuesday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTuesday.Location = New System.Drawing.Point(24, 0)
        Me.lblTuesday.Name = "lblTuesday"
        Me.lblTuesday.Size = New System.Drawing.Size(12, 16)
        Me.lblTuesday.TabIndex = 11
        Me.lblTuesday.Text = GenericCommManager.I18n.GetString("CTLW_T_2197")
        '
        'lblMonday
        '
        Me.lblMonday.BackColor = System.Drawing.Color.LightGreen
        Me.lblMonday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMonday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonday.Location = New System.Drawing.Point(12, 0)
        Me.lblMonday.Name = "lblMonday"
        Me.lblMonday.Size = New System.Drawing.Size(12, 16)
        Me.lblMonday.TabIndex = 10
        Me.lblMonday.Text = GenericCommManager.I18n.GetString("CTLW_M_2199")
        '
        'lblSunday
        '
        Me.lblSunday.BackColor = System.Drawing.Color.LightGreen
        Me.lblSunday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSunday.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSunday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunday.Location = New System.Drawing.Point(0, 0)
        Me.lblSunday.Name = "lblSunday"
        Me.lblSunday.Size = New System.Drawing.Size(12, 16)
        Me.lblSunday.TabIndex = 9
        Me.lblSunday.Text = GenericCommManager.I18n.GetString("CTLW_S_2196")
        '
        'lblWaterType
        '
        Me.lblWaterType.BackColor = System.Drawing.SystemColors.Control
        Me.lblWaterType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWaterType.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaterType.Location = New System.Drawing.Point(30, 8)
        Me.lblWaterType.Name = "lblWaterType"
        Me.lblWaterType.Size = New System.Drawing.Size(85, 16)
        Me.lblWaterType.TabIndex = 17
        Me.lblWaterType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWaterType.Visible = False
        '
        'ctlWaterDays
        '
        Me.Controls.Add(Me.panDays)
        Me.Controls.Add(Me.lblWaterType)
        Me.Name = "ctlWaterDays"
        Me.Size = New System.Drawing.Size(144, 32)
        Me.panDays.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
