Partial Class ctlSingleDayView
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlOutterPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents lblWeekdayName As System.Windows.Forms.Label
    Friend WithEvents pnlDisplay As System.Windows.Forms.Panel
    Friend WithEvents picWater As System.Windows.Forms.PictureBox
    Friend WithEvents picAlarm As System.Windows.Forms.PictureBox
    Friend WithEvents picNonWater As System.Windows.Forms.PictureBox
    Friend WithEvents picNote As System.Windows.Forms.PictureBox
    Friend WithEvents pnlDarkColor As System.Windows.Forms.Panel
    Friend WithEvents imgLstDayView As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSingleDayView))
        Me.pnlOutterPanel = New System.Windows.Forms.Panel
        Me.pnlDarkColor = New System.Windows.Forms.Panel
        Me.pnlDisplay = New System.Windows.Forms.Panel
        Me.picNote = New System.Windows.Forms.PictureBox
        Me.picNonWater = New System.Windows.Forms.PictureBox
        Me.picAlarm = New System.Windows.Forms.PictureBox
        Me.picWater = New System.Windows.Forms.PictureBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblWeekdayName = New System.Windows.Forms.Label
        Me.lblDay = New System.Windows.Forms.Label
        Me.imgLstDayView = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlOutterPanel.SuspendLayout()
        Me.pnlDarkColor.SuspendLayout()
        Me.pnlDisplay.SuspendLayout()
        CType(Me.picNote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNonWater, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAlarm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWater, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOutterPanel
        '
        Me.pnlOutterPanel.BackColor = System.Drawing.Color.Yellow
        Me.pnlOutterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOutterPanel.Controls.Add(Me.pnlDarkColor)
        Me.pnlOutterPanel.Controls.Add(Me.pnlTop)
        Me.pnlOutterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOutterPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlOutterPanel.Name = "pnlOutterPanel"
        Me.pnlOutterPanel.Size = New System.Drawing.Size(112, 120)
        Me.pnlOutterPanel.TabIndex = 0
        '
        'pnlDarkColor
        '
        Me.pnlDarkColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDarkColor.BackColor = System.Drawing.Color.Gold
        Me.pnlDarkColor.Controls.Add(Me.pnlDisplay)
        Me.pnlDarkColor.Location = New System.Drawing.Point(2, 27)
        Me.pnlDarkColor.Name = "pnlDarkColor"
        Me.pnlDarkColor.Size = New System.Drawing.Size(106, 90)
        Me.pnlDarkColor.TabIndex = 2
        '
        'pnlDisplay
        '
        Me.pnlDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDisplay.BackColor = System.Drawing.Color.White
        Me.pnlDisplay.Controls.Add(Me.picNote)
        Me.pnlDisplay.Controls.Add(Me.picNonWater)
        Me.pnlDisplay.Controls.Add(Me.picAlarm)
        Me.pnlDisplay.Controls.Add(Me.picWater)
        Me.pnlDisplay.Location = New System.Drawing.Point(2, 2)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlDisplay.Size = New System.Drawing.Size(102, 86)
        Me.pnlDisplay.TabIndex = 1
        '
        'picNote
        '
        Me.picNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picNote.BackColor = System.Drawing.Color.White
        Me.picNote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picNote.Image = CType(resources.GetObject("picNote.Image"), System.Drawing.Image)
        Me.picNote.Location = New System.Drawing.Point(81, 66)
        Me.picNote.Name = "picNote"
        Me.picNote.Size = New System.Drawing.Size(19, 19)
        Me.picNote.TabIndex = 3
        Me.picNote.TabStop = False
        Me.picNote.Visible = False
        '
        'picNonWater
        '
        Me.picNonWater.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picNonWater.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picNonWater.Image = CType(resources.GetObject("picNonWater.Image"), System.Drawing.Image)
        Me.picNonWater.Location = New System.Drawing.Point(2, 68)
        Me.picNonWater.Name = "picNonWater"
        Me.picNonWater.Size = New System.Drawing.Size(16, 16)
        Me.picNonWater.TabIndex = 2
        Me.picNonWater.TabStop = False
        Me.picNonWater.Visible = False
        '
        'picAlarm
        '
        Me.picAlarm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picAlarm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picAlarm.Image = CType(resources.GetObject("picAlarm.Image"), System.Drawing.Image)
        Me.picAlarm.Location = New System.Drawing.Point(83, 2)
        Me.picAlarm.Name = "picAlarm"
        Me.picAlarm.Size = New System.Drawing.Size(16, 16)
        Me.picAlarm.TabIndex = 1
        Me.picAlarm.TabStop = False
        Me.picAlarm.Visible = False
        '
        'picWater
        '
        Me.picWater.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picWater.Image = CType(resources.GetObject("picWater.Image"), System.Drawing.Image)
        Me.picWater.Location = New System.Drawing.Point(2, 2)
        Me.picWater.Name = "picWater"
        Me.picWater.Size = New System.Drawing.Size(16, 16)
        Me.picWater.TabIndex = 0
        Me.picWater.TabStop = False
        Me.picWater.Visible = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblWeekdayName)
        Me.pnlTop.Controls.Add(Me.lblDay)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(110, 24)
        Me.pnlTop.TabIndex = 0
        '
        'lblWeekdayName
        '
        Me.lblWeekdayName.BackColor = System.Drawing.Color.White
        Me.lblWeekdayName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWeekdayName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWeekdayName.Location = New System.Drawing.Point(0, 0)
        Me.lblWeekdayName.Name = "lblWeekdayName"
        Me.lblWeekdayName.Size = New System.Drawing.Size(78, 24)
        Me.lblWeekdayName.TabIndex = 1
        Me.lblWeekdayName.Text = GenericCommManager.I18n.GetString("CTLS_MONDAY_1663")
        Me.lblWeekdayName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDay
        '
        Me.lblDay.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDay.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblDay.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblDay.Location = New System.Drawing.Point(78, 0)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(32, 24)
        Me.lblDay.TabIndex = 0
        Me.lblDay.Text = "24"
        Me.lblDay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imgLstDayView
        '
        Me.imgLstDayView.ImageStream = CType(resources.GetObject("imgLstDayView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLstDayView.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLstDayView.Images.SetKeyName(0, "")
        Me.imgLstDayView.Images.SetKeyName(1, "")
        Me.imgLstDayView.Images.SetKeyName(2, "")
        Me.imgLstDayView.Images.SetKeyName(3, "")
        Me.imgLstDayView.Images.SetKeyName(4, "HistoricalIrrigation.ico")
        '
        'ctlSingleDayView
        '
        Me.Controls.Add(Me.pnlOutterPanel)
        Me.Name = "ctlSingleDayView"
        Me.Size = New System.Drawing.Size(112, 120)
        Me.pnlOutterPanel.ResumeLayout(False)
        Me.pnlDarkColor.ResumeLayout(False)
        Me.pnlDisplay.ResumeLayout(False)
        CType(Me.picNote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNonWater, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAlarm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWater, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
