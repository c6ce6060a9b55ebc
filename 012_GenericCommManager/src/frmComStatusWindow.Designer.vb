Partial Public Class frmComStatusWindow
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComStatusWindow))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlOKCancel = New System.Windows.Forms.Panel
        Me.btnOkay = New System.Windows.Forms.Button
        Me.pnlUtilities = New System.Windows.Forms.Panel
        Me.btnViewAccCommLog = New System.Windows.Forms.Button
        Me.btnSiCiCommLog = New System.Windows.Forms.Button
        Me.btnReport = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.CtlCommLEDs1 = New GenericCommManager.ctlCommLEDs
        Me.AccProgBar = New BellaNia.ctlProgressBar
        Me.pnlProgBar = New System.Windows.Forms.Panel
        Me.SiCiProgressBar = New BellaNia.ctlProgressBar
        Me.comProgress = New System.Windows.Forms.ProgressBar
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.pnlFailureSummary = New System.Windows.Forms.Panel
        Me.lblNoFailures = New System.Windows.Forms.Label
        Me.lvwFailures = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.lblFailureSummary = New System.Windows.Forms.Label
        Me.splLeftRightBottom = New System.Windows.Forms.Splitter
        Me.pnlCommSummary = New System.Windows.Forms.Panel
        Me.lvwCommSummary = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblTransmissionSummary = New System.Windows.Forms.Label
        Me.splpnlSummary = New System.Windows.Forms.Splitter
        Me.pnlAll = New System.Windows.Forms.Panel
        Me.pnlListener = New System.Windows.Forms.Panel
        Me.lvwReport = New System.Windows.Forms.ListView
        Me.chTime = New System.Windows.Forms.ColumnHeader
        Me.chMessage = New System.Windows.Forms.ColumnHeader
        Me.SiteName = New System.Windows.Forms.ColumnHeader
        Me.controllerName = New System.Windows.Forms.ColumnHeader
        Me.pnlActiveCommand = New System.Windows.Forms.Panel
        Me.pnlActiveCommandRight = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblActiveCommandValue = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlActiveCommandLeft = New System.Windows.Forms.Panel
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.Label1 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tmrProgressBar = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlOKCancel.SuspendLayout()
        Me.pnlUtilities.SuspendLayout()
        Me.pnlProgBar.SuspendLayout()
        Me.pnlSummary.SuspendLayout()
        Me.pnlFailureSummary.SuspendLayout()
        Me.pnlCommSummary.SuspendLayout()
        Me.pnlAll.SuspendLayout()
        Me.pnlListener.SuspendLayout()
        Me.pnlActiveCommand.SuspendLayout()
        Me.pnlActiveCommandRight.SuspendLayout()
        Me.pnlActiveCommandLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(60, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(61, 31)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlOKCancel)
        Me.pnlBottom.Controls.Add(Me.pnlUtilities)
        Me.pnlBottom.Controls.Add(Me.CtlCommLEDs1)
        Me.pnlBottom.Controls.Add(Me.AccProgBar)
        Me.pnlBottom.Controls.Add(Me.pnlProgBar)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 485)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(808, 56)
        Me.pnlBottom.TabIndex = 6
        '
        'pnlOKCancel
        '
        Me.pnlOKCancel.Controls.Add(Me.btnOkay)
        Me.pnlOKCancel.Controls.Add(Me.btnCancel)
        Me.pnlOKCancel.Location = New System.Drawing.Point(687, 24)
        Me.pnlOKCancel.Name = "pnlOKCancel"
        Me.pnlOKCancel.Size = New System.Drawing.Size(121, 31)
        Me.pnlOKCancel.TabIndex = 25
        '
        'btnOkay
        '
        Me.btnOkay.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOkay.Enabled = False
        Me.btnOkay.Location = New System.Drawing.Point(4, 0)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(56, 31)
        Me.btnOkay.TabIndex = 5
        Me.btnOkay.Text = "OK"
        '
        'pnlUtilities
        '
        Me.pnlUtilities.Controls.Add(Me.btnViewAccCommLog)
        Me.pnlUtilities.Controls.Add(Me.btnSiCiCommLog)
        Me.pnlUtilities.Controls.Add(Me.btnReport)
        Me.pnlUtilities.Controls.Add(Me.btnPrint)
        Me.pnlUtilities.Controls.Add(Me.btnExport)
        Me.pnlUtilities.Location = New System.Drawing.Point(261, 24)
        Me.pnlUtilities.Name = "pnlUtilities"
        Me.pnlUtilities.Size = New System.Drawing.Size(424, 31)
        Me.pnlUtilities.TabIndex = 24
        '
        'btnViewAccCommLog
        '
        Me.btnViewAccCommLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnViewAccCommLog.Enabled = False
        Me.btnViewAccCommLog.Location = New System.Drawing.Point(9, 0)
        Me.btnViewAccCommLog.Name = "btnViewAccCommLog"
        Me.btnViewAccCommLog.Size = New System.Drawing.Size(78, 31)
        Me.btnViewAccCommLog.TabIndex = 29
        Me.btnViewAccCommLog.Text = "ACC Log"
        Me.ToolTip1.SetToolTip(Me.btnViewAccCommLog, "View Comm Log")
        Me.btnViewAccCommLog.UseVisualStyleBackColor = True
        '
        'btnSiCiCommLog
        '
        Me.btnSiCiCommLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSiCiCommLog.Enabled = False
        Me.btnSiCiCommLog.Location = New System.Drawing.Point(87, 0)
        Me.btnSiCiCommLog.Name = "btnSiCiCommLog"
        Me.btnSiCiCommLog.Size = New System.Drawing.Size(82, 31)
        Me.btnSiCiCommLog.TabIndex = 28
        Me.btnSiCiCommLog.Text = "SiCi Log"
        Me.ToolTip1.SetToolTip(Me.btnSiCiCommLog, "View Comm Log")
        Me.btnSiCiCommLog.UseVisualStyleBackColor = True
        '
        'btnReport
        '
        Me.btnReport.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnReport.Enabled = False
        Me.btnReport.Location = New System.Drawing.Point(169, 0)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(141, 31)
        Me.btnReport.TabIndex = 26
        Me.btnReport.Text = "SiCi Comm Summary"
        Me.ToolTip1.SetToolTip(Me.btnReport, "SiCi Comm Summary Report")
        Me.btnReport.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrint.Enabled = False
        Me.btnPrint.Location = New System.Drawing.Point(310, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(57, 31)
        Me.btnPrint.TabIndex = 21
        Me.btnPrint.Text = "Print"
        '
        'btnExport
        '
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExport.Enabled = False
        Me.btnExport.Location = New System.Drawing.Point(367, 0)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(57, 31)
        Me.btnExport.TabIndex = 21
        Me.btnExport.Text = "Export"
        '
        'CtlCommLEDs1
        '
        Me.CtlCommLEDs1.BackColor = System.Drawing.Color.Silver
        Me.CtlCommLEDs1.LEDStatus = GenericCommManager.mdlShared.LEDCommStatus_e.Idle
        Me.CtlCommLEDs1.Location = New System.Drawing.Point(0, 28)
        Me.CtlCommLEDs1.Name = "CtlCommLEDs1"
        Me.CtlCommLEDs1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlCommLEDs1.Size = New System.Drawing.Size(41, 24)
        Me.CtlCommLEDs1.TabIndex = 22
        '
        'AccProgBar
        '
        Me.AccProgBar.BackColor = System.Drawing.SystemColors.Control
        Me.AccProgBar.BandWidthPercentage = 0.2!
        Me.AccProgBar.Color = System.Drawing.Color.RoyalBlue
        Me.AccProgBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AccProgBar.Location = New System.Drawing.Point(47, 28)
        Me.AccProgBar.Message = "Communicating ...."
        Me.AccProgBar.Name = "AccProgBar"
        Me.AccProgBar.Percentage = 0.5R
        Me.AccProgBar.Size = New System.Drawing.Size(211, 24)
        Me.AccProgBar.Style = BellaNia.ctlProgressBar.eBarStyle.Pulse
        Me.AccProgBar.TabIndex = 20
        '
        'pnlProgBar
        '
        Me.pnlProgBar.Controls.Add(Me.SiCiProgressBar)
        Me.pnlProgBar.Controls.Add(Me.comProgress)
        Me.pnlProgBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgBar.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgBar.Name = "pnlProgBar"
        Me.pnlProgBar.Size = New System.Drawing.Size(808, 24)
        Me.pnlProgBar.TabIndex = 5
        '
        'SiCiProgressBar
        '
        Me.SiCiProgressBar.BackColor = System.Drawing.SystemColors.Control
        Me.SiCiProgressBar.BandWidthPercentage = 0.25!
        Me.SiCiProgressBar.Color = System.Drawing.Color.Blue
        Me.SiCiProgressBar.Location = New System.Drawing.Point(4, 3)
        Me.SiCiProgressBar.Message = ""
        Me.SiCiProgressBar.Name = "SiCiProgressBar"
        Me.SiCiProgressBar.Percentage = 0.0R
        Me.SiCiProgressBar.Size = New System.Drawing.Size(799, 19)
        Me.SiCiProgressBar.Style = BellaNia.ctlProgressBar.eBarStyle.Pulse
        Me.SiCiProgressBar.TabIndex = 7
        '
        'comProgress
        '
        Me.comProgress.Location = New System.Drawing.Point(4, 4)
        Me.comProgress.Name = "comProgress"
        Me.comProgress.Size = New System.Drawing.Size(799, 18)
        Me.comProgress.TabIndex = 3
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.pnlFailureSummary)
        Me.pnlSummary.Controls.Add(Me.splLeftRightBottom)
        Me.pnlSummary.Controls.Add(Me.pnlCommSummary)
        Me.pnlSummary.Controls.Add(Me.splpnlSummary)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSummary.Location = New System.Drawing.Point(0, 351)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(807, 128)
        Me.pnlSummary.TabIndex = 7
        '
        'pnlFailureSummary
        '
        Me.pnlFailureSummary.Controls.Add(Me.lblNoFailures)
        Me.pnlFailureSummary.Controls.Add(Me.lvwFailures)
        Me.pnlFailureSummary.Controls.Add(Me.lblFailureSummary)
        Me.pnlFailureSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFailureSummary.Location = New System.Drawing.Point(221, 6)
        Me.pnlFailureSummary.Name = "pnlFailureSummary"
        Me.pnlFailureSummary.Size = New System.Drawing.Size(586, 122)
        Me.pnlFailureSummary.TabIndex = 23
        '
        'lblNoFailures
        '
        Me.lblNoFailures.BackColor = System.Drawing.Color.White
        Me.lblNoFailures.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoFailures.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoFailures.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblNoFailures.Location = New System.Drawing.Point(133, 76)
        Me.lblNoFailures.Name = "lblNoFailures"
        Me.lblNoFailures.Size = New System.Drawing.Size(336, 24)
        Me.lblNoFailures.TabIndex = 20
        Me.lblNoFailures.Text = "- - - - - No Failures - - - - -"
        Me.lblNoFailures.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoFailures.Visible = False
        '
        'lvwFailures
        '
        Me.lvwFailures.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvwFailures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwFailures.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwFailures.FullRowSelect = True
        Me.lvwFailures.GridLines = True
        Me.lvwFailures.Location = New System.Drawing.Point(0, 20)
        Me.lvwFailures.Name = "lvwFailures"
        Me.lvwFailures.Size = New System.Drawing.Size(586, 102)
        Me.lvwFailures.TabIndex = 19
        Me.lvwFailures.UseCompatibleStateImageBehavior = False
        Me.lvwFailures.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Time"
        Me.ColumnHeader2.Width = 62
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Site"
        Me.ColumnHeader3.Width = 105
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Controller"
        Me.ColumnHeader4.Width = 123
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Executing Command"
        Me.ColumnHeader5.Width = 145
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Main Command"
        Me.ColumnHeader6.Width = 148
        '
        'lblFailureSummary
        '
        Me.lblFailureSummary.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblFailureSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFailureSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailureSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFailureSummary.Location = New System.Drawing.Point(0, 0)
        Me.lblFailureSummary.Name = "lblFailureSummary"
        Me.lblFailureSummary.Size = New System.Drawing.Size(586, 20)
        Me.lblFailureSummary.TabIndex = 18
        Me.lblFailureSummary.Text = "Communication Warnings / Failures"
        Me.lblFailureSummary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splLeftRightBottom
        '
        Me.splLeftRightBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splLeftRightBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splLeftRightBottom.Location = New System.Drawing.Point(216, 6)
        Me.splLeftRightBottom.Name = "splLeftRightBottom"
        Me.splLeftRightBottom.Size = New System.Drawing.Size(5, 122)
        Me.splLeftRightBottom.TabIndex = 20
        Me.splLeftRightBottom.TabStop = False
        '
        'pnlCommSummary
        '
        Me.pnlCommSummary.Controls.Add(Me.lvwCommSummary)
        Me.pnlCommSummary.Controls.Add(Me.lblTransmissionSummary)
        Me.pnlCommSummary.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCommSummary.Location = New System.Drawing.Point(0, 6)
        Me.pnlCommSummary.Name = "pnlCommSummary"
        Me.pnlCommSummary.Size = New System.Drawing.Size(216, 122)
        Me.pnlCommSummary.TabIndex = 22
        '
        'lvwCommSummary
        '
        Me.lvwCommSummary.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwCommSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwCommSummary.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwCommSummary.FullRowSelect = True
        Me.lvwCommSummary.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwCommSummary.Location = New System.Drawing.Point(0, 20)
        Me.lvwCommSummary.Name = "lvwCommSummary"
        Me.lvwCommSummary.Size = New System.Drawing.Size(216, 102)
        Me.lvwCommSummary.TabIndex = 18
        Me.lvwCommSummary.UseCompatibleStateImageBehavior = False
        Me.lvwCommSummary.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Summary"
        Me.ColumnHeader1.Width = 212
        '
        'lblTransmissionSummary
        '
        Me.lblTransmissionSummary.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTransmissionSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTransmissionSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransmissionSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTransmissionSummary.Location = New System.Drawing.Point(0, 0)
        Me.lblTransmissionSummary.Name = "lblTransmissionSummary"
        Me.lblTransmissionSummary.Size = New System.Drawing.Size(216, 20)
        Me.lblTransmissionSummary.TabIndex = 17
        Me.lblTransmissionSummary.Text = "Communication Summary"
        Me.lblTransmissionSummary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splpnlSummary
        '
        Me.splpnlSummary.BackColor = System.Drawing.Color.CadetBlue
        Me.splpnlSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splpnlSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.splpnlSummary.Enabled = False
        Me.splpnlSummary.Location = New System.Drawing.Point(0, 0)
        Me.splpnlSummary.Name = "splpnlSummary"
        Me.splpnlSummary.Size = New System.Drawing.Size(807, 6)
        Me.splpnlSummary.TabIndex = 25
        Me.splpnlSummary.TabStop = False
        '
        'pnlAll
        '
        Me.pnlAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlAll.Controls.Add(Me.pnlListener)
        Me.pnlAll.Controls.Add(Me.pnlSummary)
        Me.pnlAll.Controls.Add(Me.pnlActiveCommand)
        Me.pnlAll.Location = New System.Drawing.Point(0, 0)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(807, 479)
        Me.pnlAll.TabIndex = 9
        '
        'pnlListener
        '
        Me.pnlListener.Controls.Add(Me.lvwReport)
        Me.pnlListener.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlListener.Location = New System.Drawing.Point(0, 48)
        Me.pnlListener.Name = "pnlListener"
        Me.pnlListener.Size = New System.Drawing.Size(807, 303)
        Me.pnlListener.TabIndex = 14
        '
        'lvwReport
        '
        Me.lvwReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwReport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTime, Me.chMessage, Me.SiteName, Me.controllerName})
        Me.lvwReport.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwReport.FullRowSelect = True
        Me.lvwReport.GridLines = True
        Me.lvwReport.HideSelection = False
        Me.lvwReport.Location = New System.Drawing.Point(0, 0)
        Me.lvwReport.Name = "lvwReport"
        Me.lvwReport.Size = New System.Drawing.Size(807, 304)
        Me.lvwReport.TabIndex = 3
        Me.lvwReport.UseCompatibleStateImageBehavior = False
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
        Me.chMessage.Width = 438
        '
        'SiteName
        '
        Me.SiteName.Text = "Site"
        Me.SiteName.Width = 95
        '
        'controllerName
        '
        Me.controllerName.Text = "Controller"
        Me.controllerName.Width = 194
        '
        'pnlActiveCommand
        '
        Me.pnlActiveCommand.BackColor = System.Drawing.SystemColors.Control
        Me.pnlActiveCommand.Controls.Add(Me.pnlActiveCommandRight)
        Me.pnlActiveCommand.Controls.Add(Me.Splitter2)
        Me.pnlActiveCommand.Controls.Add(Me.pnlActiveCommandLeft)
        Me.pnlActiveCommand.Controls.Add(Me.Splitter1)
        Me.pnlActiveCommand.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActiveCommand.Location = New System.Drawing.Point(0, 0)
        Me.pnlActiveCommand.Name = "pnlActiveCommand"
        Me.pnlActiveCommand.Size = New System.Drawing.Size(807, 48)
        Me.pnlActiveCommand.TabIndex = 10
        '
        'pnlActiveCommandRight
        '
        Me.pnlActiveCommandRight.Controls.Add(Me.Splitter3)
        Me.pnlActiveCommandRight.Controls.Add(Me.Splitter4)
        Me.pnlActiveCommandRight.Controls.Add(Me.lblActiveCommandValue)
        Me.pnlActiveCommandRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlActiveCommandRight.Location = New System.Drawing.Point(172, 0)
        Me.pnlActiveCommandRight.Name = "pnlActiveCommandRight"
        Me.pnlActiveCommandRight.Size = New System.Drawing.Size(635, 43)
        Me.pnlActiveCommandRight.TabIndex = 22
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.CadetBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 12)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(635, 6)
        Me.Splitter3.TabIndex = 21
        Me.Splitter3.TabStop = False
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 18)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(635, 5)
        Me.Splitter4.TabIndex = 20
        Me.Splitter4.TabStop = False
        '
        'lblActiveCommandValue
        '
        Me.lblActiveCommandValue.BackColor = System.Drawing.Color.Lavender
        Me.lblActiveCommandValue.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblActiveCommandValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActiveCommandValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActiveCommandValue.Location = New System.Drawing.Point(0, 23)
        Me.lblActiveCommandValue.Name = "lblActiveCommandValue"
        Me.lblActiveCommandValue.Size = New System.Drawing.Size(635, 20)
        Me.lblActiveCommandValue.TabIndex = 19
        Me.lblActiveCommandValue.Text = "Synchronize Controller"
        Me.lblActiveCommandValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(168, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(4, 43)
        Me.Splitter2.TabIndex = 21
        Me.Splitter2.TabStop = False
        '
        'pnlActiveCommandLeft
        '
        Me.pnlActiveCommandLeft.Controls.Add(Me.Splitter6)
        Me.pnlActiveCommandLeft.Controls.Add(Me.Splitter5)
        Me.pnlActiveCommandLeft.Controls.Add(Me.Label1)
        Me.pnlActiveCommandLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlActiveCommandLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlActiveCommandLeft.Name = "pnlActiveCommandLeft"
        Me.pnlActiveCommandLeft.Size = New System.Drawing.Size(168, 43)
        Me.pnlActiveCommandLeft.TabIndex = 7
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.CadetBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(0, 12)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(168, 6)
        Me.Splitter6.TabIndex = 21
        Me.Splitter6.TabStop = False
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 18)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(168, 5)
        Me.Splitter5.TabIndex = 20
        Me.Splitter5.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Honeydew
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 20)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Current Command:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 43)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(807, 5)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'tmrProgressBar
        '
        Me.tmrProgressBar.Interval = 250
        '
        'frmComStatusWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 13)
        Me.ClientSize = New System.Drawing.Size(808, 541)
        Me.Controls.Add(Me.pnlAll)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmComStatusWindow"
        Me.Text = "  Communication Status Window"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlOKCancel.ResumeLayout(False)
        Me.pnlUtilities.ResumeLayout(False)
        Me.pnlProgBar.ResumeLayout(False)
        Me.pnlSummary.ResumeLayout(False)
        Me.pnlFailureSummary.ResumeLayout(False)
        Me.pnlCommSummary.ResumeLayout(False)
        Me.pnlAll.ResumeLayout(False)
        Me.pnlListener.ResumeLayout(False)
        Me.pnlActiveCommand.ResumeLayout(False)
        Me.pnlActiveCommandRight.ResumeLayout(False)
        Me.pnlActiveCommandLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents pnlOKCancel As System.Windows.Forms.Panel
    Friend WithEvents pnlUtilities As System.Windows.Forms.Panel
    Public WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents btnReport As System.Windows.Forms.Button
    Friend WithEvents btnViewAccCommLog As System.Windows.Forms.Button
    Friend WithEvents btnSiCiCommLog As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents splLeftRightBottom As System.Windows.Forms.Splitter
    Friend WithEvents tmrProgressBar As System.Windows.Forms.Timer
    Friend WithEvents pnlCommSummary As System.Windows.Forms.Panel
    Friend WithEvents lvwCommSummary As System.Windows.Forms.ListView
    Friend WithEvents lblTransmissionSummary As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlFailureSummary As System.Windows.Forms.Panel
    Public WithEvents lblNoFailures As System.Windows.Forms.Label 'if code redefines width of this control make it public
    Friend WithEvents lblFailureSummary As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlAll As System.Windows.Forms.Panel
    Public WithEvents btnCancel As System.Windows.Forms.Button 'if code redefines width of this control make it public
    Public WithEvents comProgress As System.Windows.Forms.ProgressBar 'if code redefines width of this control make it public
    Public WithEvents lvwFailures As System.Windows.Forms.ListView 'if code redefines width of this control make it public
    Friend WithEvents CtlCommLEDs1 As GenericCommManager.ctlCommLEDs
    Friend WithEvents SiCiProgressBar As BellaNia.ctlProgressBar
    Friend WithEvents AccProgBar As BellaNia.ctlProgressBar
    Friend WithEvents pnlActiveCommand As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents lblActiveCommandValue As System.Windows.Forms.Label
    Friend WithEvents pnlActiveCommandLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlActiveCommandRight As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlProgBar As System.Windows.Forms.Panel
    Friend WithEvents pnlListener As System.Windows.Forms.Panel
    Public WithEvents lvwReport As System.Windows.Forms.ListView
    Friend WithEvents chTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMessage As System.Windows.Forms.ColumnHeader
    Friend WithEvents SiteName As System.Windows.Forms.ColumnHeader
    Friend WithEvents controllerName As System.Windows.Forms.ColumnHeader
    Friend WithEvents splpnlSummary As System.Windows.Forms.Splitter

End Class
