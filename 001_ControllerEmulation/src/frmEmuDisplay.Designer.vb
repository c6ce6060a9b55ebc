Partial Class frmEmuDisplay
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

    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents cboDays As System.Windows.Forms.ComboBox
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlGantt As System.Windows.Forms.Panel
    Friend WithEvents EmuDisplayHeader1 As EmuDisplayHeader
    Friend WithEvents EmuDisplay1 As EmuDisplay
    Friend WithEvents splPrograms As System.Windows.Forms.Splitter
    Friend WithEvents pnlPrograms As System.Windows.Forms.Panel
    Friend WithEvents EmuDisplayItemsColumn1 As EmuDisplayItemsColumn
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lblDays = New System.Windows.Forms.Label
        Me.cboDays = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.pnlGantt = New System.Windows.Forms.Panel
        Me.EmuDisplayHeader1 = New ControllerEmulation.EmuDisplayHeader
        Me.EmuDisplay1 = New ControllerEmulation.EmuDisplay
        Me.splPrograms = New System.Windows.Forms.Splitter
        Me.pnlPrograms = New System.Windows.Forms.Panel
        Me.EmuDisplayItemsColumn1 = New ControllerEmulation.EmuDisplayItemsColumn
        Me.pnlOptions.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.pnlGantt.SuspendLayout()
        Me.pnlPrograms.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(946, 11)
        Me.pnlTop.TabIndex = 15
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.Splitter4)
        Me.pnlOptions.Controls.Add(Me.pnlLeft)
        Me.pnlOptions.Controls.Add(Me.Button1)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptions.Location = New System.Drawing.Point(0, 131)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(946, 36)
        Me.pnlOptions.TabIndex = 22
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(272, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 36)
        Me.Splitter4.TabIndex = 14
        Me.Splitter4.TabStop = False
        Me.Splitter4.Visible = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.lblDays)
        Me.pnlLeft.Controls.Add(Me.cboDays)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(272, 36)
        Me.pnlLeft.TabIndex = 4
        '
        'lblDays
        '
        Me.lblDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDays.AutoSize = True
        Me.lblDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDays.Location = New System.Drawing.Point(27, 10)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(84, 16)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = "Emulation Day:"
        Me.lblDays.Visible = False
        '
        'cboDays
        '
        Me.cboDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboDays.Location = New System.Drawing.Point(144, 7)
        Me.cboDays.Name = "cboDays"
        Me.cboDays.Size = New System.Drawing.Size(96, 21)
        Me.cboDays.TabIndex = 1
        Me.cboDays.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(848, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Exit"
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.pnlGantt)
        Me.pnlMiddle.Controls.Add(Me.splPrograms)
        Me.pnlMiddle.Controls.Add(Me.pnlPrograms)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 11)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(946, 120)
        Me.pnlMiddle.TabIndex = 26
        '
        'pnlGantt
        '
        Me.pnlGantt.Controls.Add(Me.EmuDisplayHeader1)
        Me.pnlGantt.Controls.Add(Me.EmuDisplay1)
        Me.pnlGantt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGantt.Location = New System.Drawing.Point(117, 0)
        Me.pnlGantt.Name = "pnlGantt"
        Me.pnlGantt.Size = New System.Drawing.Size(829, 120)
        Me.pnlGantt.TabIndex = 26
        '
        'EmuDisplayHeader1
        '
        Me.EmuDisplayHeader1.BackColor = System.Drawing.Color.Gray
        Me.EmuDisplayHeader1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmuDisplayHeader1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EmuDisplayHeader1.HoursToDisplay = 24
        Me.EmuDisplayHeader1.Location = New System.Drawing.Point(0, 92)
        Me.EmuDisplayHeader1.Name = "EmuDisplayHeader1"
        Me.EmuDisplayHeader1.Size = New System.Drawing.Size(829, 28)
        Me.EmuDisplayHeader1.TabIndex = 1
        '
        'EmuDisplay1
        '
        Me.EmuDisplay1.BackColor = System.Drawing.Color.Silver
        Me.EmuDisplay1.ColumnZeroBackColor = System.Drawing.Color.DarkGray
        Me.EmuDisplay1.ControlStatus = ControllerEmulation.EmuDisplay.GraphStatus.Idle
        Me.EmuDisplay1.Dock = System.Windows.Forms.DockStyle.Top
        Me.EmuDisplay1.GraphicsTransform = Nothing
        Me.EmuDisplay1.HeaderBackColor = System.Drawing.Color.DarkGray
        Me.EmuDisplay1.Location = New System.Drawing.Point(0, 0)
        Me.EmuDisplay1.MaxPrograms = 18
        Me.EmuDisplay1.Name = "EmuDisplay1"
        Me.EmuDisplay1.NonWWGraphicsDB = Nothing
        Me.EmuDisplay1.RowHeight = 15.0!
        Me.EmuDisplay1.Size = New System.Drawing.Size(829, 92)
        Me.EmuDisplay1.TabIndex = 0
        '
        'splPrograms
        '
        Me.splPrograms.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splPrograms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splPrograms.Location = New System.Drawing.Point(112, 0)
        Me.splPrograms.Name = "splPrograms"
        Me.splPrograms.Size = New System.Drawing.Size(5, 120)
        Me.splPrograms.TabIndex = 25
        Me.splPrograms.TabStop = False
        Me.splPrograms.Visible = False
        '
        'pnlPrograms
        '
        Me.pnlPrograms.Controls.Add(Me.EmuDisplayItemsColumn1)
        Me.pnlPrograms.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlPrograms.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrograms.Name = "pnlPrograms"
        Me.pnlPrograms.Size = New System.Drawing.Size(112, 120)
        Me.pnlPrograms.TabIndex = 24
        '
        'EmuDisplayItemsColumn1
        '
        Me.EmuDisplayItemsColumn1.BackColor = System.Drawing.Color.Gray
        Me.EmuDisplayItemsColumn1.Controller = Nothing
        Me.EmuDisplayItemsColumn1.CurrentDayIndex = 0
        Me.EmuDisplayItemsColumn1.DisplayRowNumber = True
        Me.EmuDisplayItemsColumn1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmuDisplayItemsColumn1.HeaderHeight = 27
        Me.EmuDisplayItemsColumn1.Location = New System.Drawing.Point(0, 0)
        Me.EmuDisplayItemsColumn1.Name = "EmuDisplayItemsColumn1"
        Me.EmuDisplayItemsColumn1.RowHeight = 15.0!
        Me.EmuDisplayItemsColumn1.Rows = 60
        Me.EmuDisplayItemsColumn1.Size = New System.Drawing.Size(112, 120)
        Me.EmuDisplayItemsColumn1.TabIndex = 25
        '
        'frmEmuDisplay
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(946, 167)
        Me.Controls.Add(Me.pnlMiddle)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmuDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Emulation Results"
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.pnlGantt.ResumeLayout(False)
        Me.pnlPrograms.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
