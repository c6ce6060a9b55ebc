Partial Class frmAutoSyncStatus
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
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents CtlCommLEDs1 As ctlCommLEDs
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents pnlMainCommand As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlCMD As System.Windows.Forms.Panel
    Friend WithEvents lblCMDValue As System.Windows.Forms.Label
    Friend WithEvents pnlCMDData As System.Windows.Forms.Panel
    Public WithEvents lvwReport As System.Windows.Forms.ListView
    Friend WithEvents chTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMessage As System.Windows.Forms.ColumnHeader
    Friend WithEvents SiteName As System.Windows.Forms.ColumnHeader
    Friend WithEvents controllerName As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.CtlCommLEDs1 = New GenericCommManager.ctlCommLEDs
        Me.btnCancel = New System.Windows.Forms.Button
        Me.splTopBottom = New System.Windows.Forms.Splitter
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlMainCommand = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlCMDData = New System.Windows.Forms.Panel
        Me.lvwReport = New System.Windows.Forms.ListView
        Me.chTime = New System.Windows.Forms.ColumnHeader
        Me.chMessage = New System.Windows.Forms.ColumnHeader
        Me.SiteName = New System.Windows.Forms.ColumnHeader
        Me.controllerName = New System.Windows.Forms.ColumnHeader
        Me.pnlCMD = New System.Windows.Forms.Panel
        Me.lblCMDValue = New System.Windows.Forms.Label
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar
        Me.pnlBottom.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlMainCommand.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlCMDData.SuspendLayout()
        Me.pnlCMD.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.CtlCommLEDs1)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 244)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(728, 40)
        Me.pnlBottom.TabIndex = 0
        '
        'CtlCommLEDs1
        '
        Me.CtlCommLEDs1.DockPadding.All = 2
        Me.CtlCommLEDs1.LEDStatus = mdlShared.LEDCommStatus_e.Idle
        Me.CtlCommLEDs1.Location = New System.Drawing.Point(8, 8)
        Me.CtlCommLEDs1.Name = "CtlCommLEDs1"
        Me.CtlCommLEDs1.Size = New System.Drawing.Size(64, 24)
        Me.CtlCommLEDs1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(624, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splTopBottom.Location = New System.Drawing.Point(0, 239)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(728, 5)
        Me.splTopBottom.TabIndex = 6
        Me.splTopBottom.TabStop = False
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlMainCommand)
        Me.pnlMain.Controls.Add(Me.CtlProgressBar1)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(728, 239)
        Me.pnlMain.TabIndex = 7
        '
        'pnlMainCommand
        '
        Me.pnlMainCommand.Controls.Add(Me.pnlTop)
        Me.pnlMainCommand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainCommand.DockPadding.All = 3
        Me.pnlMainCommand.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainCommand.Name = "pnlMainCommand"
        Me.pnlMainCommand.Size = New System.Drawing.Size(728, 215)
        Me.pnlMainCommand.TabIndex = 4
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlCMDData)
        Me.pnlTop.Controls.Add(Me.pnlCMD)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(722, 209)
        Me.pnlTop.TabIndex = 21
        '
        'pnlCMDData
        '
        Me.pnlCMDData.Controls.Add(Me.lvwReport)
        Me.pnlCMDData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCMDData.Location = New System.Drawing.Point(0, 24)
        Me.pnlCMDData.Name = "pnlCMDData"
        Me.pnlCMDData.Size = New System.Drawing.Size(722, 185)
        Me.pnlCMDData.TabIndex = 2
        '
        'lvwReport
        '
        Me.lvwReport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTime, Me.chMessage, Me.SiteName, Me.controllerName})
        Me.lvwReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwReport.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwReport.FullRowSelect = True
        Me.lvwReport.GridLines = True
        Me.lvwReport.HideSelection = False
        Me.lvwReport.Location = New System.Drawing.Point(0, 0)
        Me.lvwReport.Name = "lvwReport"
        Me.lvwReport.Size = New System.Drawing.Size(722, 185)
        Me.lvwReport.TabIndex = 4
        Me.lvwReport.View = System.Windows.Forms.View.Details
        '
        'chTime
        '
        Me.chTime.Text = "Time"
        Me.chTime.Width = 98
        '
        'chMessage
        '
        Me.chMessage.Text = "Command / Response"
        Me.chMessage.Width = 415
        '
        'SiteName
        '
        Me.SiteName.Text = "Site"
        Me.SiteName.Width = 102
        '
        'controllerName
        '
        Me.controllerName.Text = "Controller"
        Me.controllerName.Width = 188
        '
        'pnlCMD
        '
        Me.pnlCMD.Controls.Add(Me.lblCMDValue)
        Me.pnlCMD.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCMD.DockPadding.All = 1
        Me.pnlCMD.Location = New System.Drawing.Point(0, 0)
        Me.pnlCMD.Name = "pnlCMD"
        Me.pnlCMD.Size = New System.Drawing.Size(722, 24)
        Me.pnlCMD.TabIndex = 0
        '
        'lblCMDValue
        '
        Me.lblCMDValue.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblCMDValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCMDValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCMDValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCMDValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCMDValue.Location = New System.Drawing.Point(1, 1)
        Me.lblCMDValue.Name = "lblCMDValue"
        Me.lblCMDValue.Size = New System.Drawing.Size(720, 22)
        Me.lblCMDValue.TabIndex = 24
        Me.lblCMDValue.Text = " Synchronize System"
        Me.lblCMDValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlProgressBar1.Location = New System.Drawing.Point(0, 215)
        Me.CtlProgressBar1.Message = "Idle .... "
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0.2
        Me.CtlProgressBar1.Size = New System.Drawing.Size(728, 24)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.Marquee
        Me.CtlProgressBar1.TabIndex = 3
        '
        'frmAutoSyncStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(728, 284)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.splTopBottom)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "frmAutoSyncStatus"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMainCommand.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlCMDData.ResumeLayout(False)
        Me.pnlCMD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
