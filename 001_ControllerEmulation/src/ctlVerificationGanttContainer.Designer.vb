<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlVerificationGanttContainer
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
        Dim EmuGraphicObjectsDB1 As ControllerEmulation.EmuGraphicObjectsDB = New ControllerEmulation.EmuGraphicObjectsDB
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlVerificationGanttContainer))
        Me.pnlGantt = New System.Windows.Forms.Panel
        Me.CtlVerificationGantt1 = New ControllerEmulation.ctlVerificationGantt
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.EmuDisplayHeader1 = New ControllerEmulation.EmuDisplayHeader
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.lblCurrentDate = New System.Windows.Forms.Label
        Me.pnlLeftBottom = New System.Windows.Forms.Panel
        Me.pnlScrollBar = New System.Windows.Forms.Panel
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.pnlGantt.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlScrollBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlGantt
        '
        Me.pnlGantt.Controls.Add(Me.CtlVerificationGantt1)
        Me.pnlGantt.Controls.Add(Me.Panel1)
        Me.pnlGantt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGantt.Location = New System.Drawing.Point(0, 0)
        Me.pnlGantt.Name = "pnlGantt"
        Me.pnlGantt.Size = New System.Drawing.Size(541, 479)
        Me.pnlGantt.TabIndex = 3
        '
        'CtlVerificationGantt1
        '
        Me.CtlVerificationGantt1.ActiveRowIndex = 0
        Me.CtlVerificationGantt1.ColumnZeroBackColor = System.Drawing.Color.DarkGray
        Me.CtlVerificationGantt1.ControlStatus = ControllerEmulation.ctlVerificationGantt.GraphStatus.Idle
        Me.CtlVerificationGantt1.Dock = System.Windows.Forms.DockStyle.Fill
        EmuGraphicObjectsDB1.Transform = CType(resources.GetObject("EmuGraphicObjectsDB1.Transform"), System.Drawing.PointF)
        EmuGraphicObjectsDB1.ZoomDecimal = 1.0!
        Me.CtlVerificationGantt1.GraphicsDatabase = EmuGraphicObjectsDB1
        Me.CtlVerificationGantt1.GraphicsRowItems = Nothing
        Me.CtlVerificationGantt1.GraphicsTransform = Nothing
        Me.CtlVerificationGantt1.HeaderBackColor = System.Drawing.Color.DarkGray
        Me.CtlVerificationGantt1.HoursToDisplay = 24
        Me.CtlVerificationGantt1.Location = New System.Drawing.Point(0, 0)
        Me.CtlVerificationGantt1.MaxPrograms = 18
        Me.CtlVerificationGantt1.Name = "CtlVerificationGantt1"
        Me.CtlVerificationGantt1.NonWWGraphicsDB = Nothing
        Me.CtlVerificationGantt1.RowHeight = 15.0!
        Me.CtlVerificationGantt1.Size = New System.Drawing.Size(541, 411)
        Me.CtlVerificationGantt1.TabIndex = 13
        Me.CtlVerificationGantt1.ViolationsDB = Nothing
        Me.CtlVerificationGantt1.XOffset = 0.0!
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DateTimePicker1)
        Me.Panel1.Controls.Add(Me.EmuDisplayHeader1)
        Me.Panel1.Controls.Add(Me.HScrollBar1)
        Me.Panel1.Controls.Add(Me.lblCurrentDate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 411)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(541, 68)
        Me.Panel1.TabIndex = 12
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.Location = New System.Drawing.Point(348, 45)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(188, 20)
        Me.DateTimePicker1.TabIndex = 13
        Me.DateTimePicker1.Visible = False
        Me.DateTimePicker1.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        '
        'EmuDisplayHeader1
        '
        Me.EmuDisplayHeader1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EmuDisplayHeader1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EmuDisplayHeader1.HoursOnly = True
        Me.EmuDisplayHeader1.HoursToDisplay = 24
        Me.EmuDisplayHeader1.Location = New System.Drawing.Point(0, 0)
        Me.EmuDisplayHeader1.Name = "EmuDisplayHeader1"
        Me.EmuDisplayHeader1.Size = New System.Drawing.Size(541, 26)
        Me.EmuDisplayHeader1.TabIndex = 12
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 26)
        Me.HScrollBar1.Maximum = 1
        Me.HScrollBar1.Minimum = 1
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(541, 16)
        Me.HScrollBar1.TabIndex = 11
        Me.HScrollBar1.Value = 1
        '
        'lblCurrentDate
        '
        Me.lblCurrentDate.BackColor = System.Drawing.Color.Silver
        Me.lblCurrentDate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCurrentDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentDate.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblCurrentDate.Location = New System.Drawing.Point(0, 42)
        Me.lblCurrentDate.Name = "lblCurrentDate"
        Me.lblCurrentDate.Size = New System.Drawing.Size(541, 26)
        Me.lblCurrentDate.TabIndex = 10
        Me.lblCurrentDate.Text = "7/16/2007"
        Me.lblCurrentDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLeftBottom
        '
        Me.pnlLeftBottom.BackColor = System.Drawing.Color.Silver
        Me.pnlLeftBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLeftBottom.Location = New System.Drawing.Point(0, 411)
        Me.pnlLeftBottom.Name = "pnlLeftBottom"
        Me.pnlLeftBottom.Size = New System.Drawing.Size(15, 68)
        Me.pnlLeftBottom.TabIndex = 0
        '
        'pnlScrollBar
        '
        Me.pnlScrollBar.Controls.Add(Me.VScrollBar1)
        Me.pnlScrollBar.Controls.Add(Me.pnlLeftBottom)
        Me.pnlScrollBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlScrollBar.Location = New System.Drawing.Point(541, 0)
        Me.pnlScrollBar.Name = "pnlScrollBar"
        Me.pnlScrollBar.Size = New System.Drawing.Size(15, 479)
        Me.pnlScrollBar.TabIndex = 1
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VScrollBar1.LargeChange = 5
        Me.VScrollBar1.Location = New System.Drawing.Point(0, 0)
        Me.VScrollBar1.Maximum = 200
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(15, 411)
        Me.VScrollBar1.TabIndex = 1
        '
        'ctlVerificationGanttContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlGantt)
        Me.Controls.Add(Me.pnlScrollBar)
        Me.Name = "ctlVerificationGanttContainer"
        Me.Size = New System.Drawing.Size(556, 479)
        Me.pnlGantt.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlScrollBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlGantt As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlScrollBar As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents CtlVerificationGantt1 As ControllerEmulation.ctlVerificationGantt
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents EmuDisplayHeader1 As ControllerEmulation.EmuDisplayHeader
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents lblCurrentDate As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

End Class
