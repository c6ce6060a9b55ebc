<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlListener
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
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlListener))
        Appearance1 = New Infragistics.Win.Appearance
        Appearance2 = New Infragistics.Win.Appearance
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHide = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnSiCiCommLog = New System.Windows.Forms.Button
        Me.btnViewAccCommLog = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.pnlUtilities = New System.Windows.Forms.Panel
        Me.pnlCancelExit = New System.Windows.Forms.Panel
        Me.CtlCommLEDs1 = New GenericCommManager.ctlCommLEDs
        Me.ctlProgressBar1 = New BellaNia.ctlProgressBar
        Me.pnlActiveCommand = New System.Windows.Forms.Panel
        Me.pnlActiveCommandRight = New System.Windows.Forms.Panel
        Me.grpBoxStats = New System.Windows.Forms.Panel
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.lblElapsedTimeValue = New System.Windows.Forms.Label
        Me.lblSpacer2 = New System.Windows.Forms.Label
        Me.lblStatusValue = New System.Windows.Forms.Label
        Me.lblSpacer = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblActiveCommandValue = New System.Windows.Forms.Label
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlActiveCommandLeft = New System.Windows.Forms.Panel
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.Splitter7 = New System.Windows.Forms.Splitter
        Me.lblCommand = New System.Windows.Forms.Label
        Me.Splitter8 = New System.Windows.Forms.Splitter
        Me.pnlCancel = New System.Windows.Forms.Panel
        Me.CtlProgressBar2 = New BellaNia.ctlProgressBar
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraListView1 = New Infragistics.Win.UltraWinListView.UltraListView
        Me.pnlUtilities.SuspendLayout()
        Me.pnlCancelExit.SuspendLayout()
        Me.pnlActiveCommand.SuspendLayout()
        Me.pnlActiveCommandRight.SuspendLayout()
        Me.grpBoxStats.SuspendLayout()
        Me.pnlActiveCommandLeft.SuspendLayout()
        Me.pnlCancel.SuspendLayout()
        CType(Me.UltraListView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnHide
        '
        Me.btnHide.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHide.Image = CType(resources.GetObject("btnHide.Image"), System.Drawing.Image)
        Me.btnHide.Location = New System.Drawing.Point(642, 0)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(22, 10)
        Me.btnHide.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.btnHide, "CTLL_HIDECOM_258")
        Me.btnHide.UseVisualStyleBackColor = True
        Me.btnHide.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(1, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "FRMA_CANCEL_149"
        Me.ToolTip1.SetToolTip(Me.btnCancel, "CTLL_CANCELC_259")
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.Location = New System.Drawing.Point(-79, 0)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(80, 26)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "FRMD_EXIT_160"
        Me.ToolTip1.SetToolTip(Me.btnExit, "CTLL_EXITFOR_263")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrint.Enabled = False
        Me.btnPrint.Location = New System.Drawing.Point(613, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 26)
        Me.btnPrint.TabIndex = 32
        Me.btnPrint.Text = "CTLL_PRINT_264"
        Me.ToolTip1.SetToolTip(Me.btnPrint, "CTLL_PRINTRE_265")
        '
        'btnSiCiCommLog
        '
        Me.btnSiCiCommLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSiCiCommLog.Enabled = False
        Me.btnSiCiCommLog.Location = New System.Drawing.Point(531, 0)
        Me.btnSiCiCommLog.Name = "btnSiCiCommLog"
        Me.btnSiCiCommLog.Size = New System.Drawing.Size(82, 26)
        Me.btnSiCiCommLog.TabIndex = 33
        Me.btnSiCiCommLog.Text = "FRMC_SICILOG_2060"
        Me.ToolTip1.SetToolTip(Me.btnSiCiCommLog, "CTLL_VIEWSIC_2236")
        Me.btnSiCiCommLog.UseVisualStyleBackColor = True
        '
        'btnViewAccCommLog
        '
        Me.btnViewAccCommLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnViewAccCommLog.Enabled = False
        Me.btnViewAccCommLog.Location = New System.Drawing.Point(453, 0)
        Me.btnViewAccCommLog.Name = "btnViewAccCommLog"
        Me.btnViewAccCommLog.Size = New System.Drawing.Size(78, 26)
        Me.btnViewAccCommLog.TabIndex = 34
        Me.btnViewAccCommLog.Text = "CTLL_ACCLOG_266"
        Me.ToolTip1.SetToolTip(Me.btnViewAccCommLog, "CTLL_VIEWACC_267")
        Me.btnViewAccCommLog.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExport.Enabled = False
        Me.btnExport.Location = New System.Drawing.Point(384, 0)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(69, 26)
        Me.btnExport.TabIndex = 35
        Me.btnExport.Text = "CTLL_EXPORT_268"
        Me.ToolTip1.SetToolTip(Me.btnExport, "CTLL_EXPORTR_269")
        '
        'pnlUtilities
        '
        Me.pnlUtilities.Controls.Add(Me.btnExport)
        Me.pnlUtilities.Controls.Add(Me.btnViewAccCommLog)
        Me.pnlUtilities.Controls.Add(Me.btnSiCiCommLog)
        Me.pnlUtilities.Controls.Add(Me.btnPrint)
        Me.pnlUtilities.Controls.Add(Me.pnlCancelExit)
        Me.pnlUtilities.Controls.Add(Me.CtlCommLEDs1)
        Me.pnlUtilities.Controls.Add(Me.ctlProgressBar1)
        Me.pnlUtilities.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlUtilities.Location = New System.Drawing.Point(0, 421)
        Me.pnlUtilities.Name = "pnlUtilities"
        Me.pnlUtilities.Size = New System.Drawing.Size(769, 26)
        Me.pnlUtilities.TabIndex = 26
        '
        'pnlCancelExit
        '
        Me.pnlCancelExit.Controls.Add(Me.btnExit)
        Me.pnlCancelExit.Controls.Add(Me.btnCancel)
        Me.pnlCancelExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlCancelExit.Location = New System.Drawing.Point(688, 0)
        Me.pnlCancelExit.Name = "pnlCancelExit"
        Me.pnlCancelExit.Size = New System.Drawing.Size(81, 26)
        Me.pnlCancelExit.TabIndex = 31
        '
        'CtlCommLEDs1
        '
        Me.CtlCommLEDs1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlCommLEDs1.LEDStatus = GenericCommManager.LEDCommStatus_e.Idle
        Me.CtlCommLEDs1.Location = New System.Drawing.Point(0, 0)
        Me.CtlCommLEDs1.Name = "CtlCommLEDs1"
        Me.CtlCommLEDs1.Padding = New System.Windows.Forms.Padding(2)
        Me.CtlCommLEDs1.Size = New System.Drawing.Size(47, 26)
        Me.CtlCommLEDs1.TabIndex = 6
        '
        'ctlProgressBar1
        '
        Me.ctlProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlProgressBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ctlProgressBar1.BandWidthPercentage = CType(0.2!, Single)
        Me.ctlProgressBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlProgressBar1.Color = System.Drawing.Color.RoyalBlue
        Me.ctlProgressBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlProgressBar1.Location = New System.Drawing.Point(50, 3)
        Me.ctlProgressBar1.Message = ""
        Me.ctlProgressBar1.Name = "ctlProgressBar1"
        Me.ctlProgressBar1.Percentage = 0
        Me.ctlProgressBar1.Size = New System.Drawing.Size(330, 21)
        Me.ctlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.manualdelegate
        Me.ctlProgressBar1.TabIndex = 21
        Me.ctlProgressBar1.Visible = False
        '
        'pnlActiveCommand
        '
        Me.pnlActiveCommand.BackColor = System.Drawing.SystemColors.Control
        Me.pnlActiveCommand.Controls.Add(Me.pnlActiveCommandRight)
        Me.pnlActiveCommand.Controls.Add(Me.Splitter5)
        Me.pnlActiveCommand.Controls.Add(Me.pnlActiveCommandLeft)
        Me.pnlActiveCommand.Controls.Add(Me.Splitter8)
        Me.pnlActiveCommand.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActiveCommand.Location = New System.Drawing.Point(0, 0)
        Me.pnlActiveCommand.Name = "pnlActiveCommand"
        Me.pnlActiveCommand.Size = New System.Drawing.Size(769, 46)
        Me.pnlActiveCommand.TabIndex = 32
        '
        'pnlActiveCommandRight
        '
        Me.pnlActiveCommandRight.Controls.Add(Me.grpBoxStats)
        Me.pnlActiveCommandRight.Controls.Add(Me.btnHide)
        Me.pnlActiveCommandRight.Controls.Add(Me.Splitter2)
        Me.pnlActiveCommandRight.Controls.Add(Me.Splitter4)
        Me.pnlActiveCommandRight.Controls.Add(Me.lblActiveCommandValue)
        Me.pnlActiveCommandRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlActiveCommandRight.Location = New System.Drawing.Point(105, 0)
        Me.pnlActiveCommandRight.Name = "pnlActiveCommandRight"
        Me.pnlActiveCommandRight.Size = New System.Drawing.Size(664, 41)
        Me.pnlActiveCommandRight.TabIndex = 22
        '
        'grpBoxStats
        '
        Me.grpBoxStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxStats.BackColor = System.Drawing.SystemColors.Control
        Me.grpBoxStats.Controls.Add(Me.lblElapsedTime)
        Me.grpBoxStats.Controls.Add(Me.lblElapsedTimeValue)
        Me.grpBoxStats.Controls.Add(Me.lblSpacer2)
        Me.grpBoxStats.Controls.Add(Me.lblStatusValue)
        Me.grpBoxStats.Controls.Add(Me.lblSpacer)
        Me.grpBoxStats.Controls.Add(Me.lblStatus)
        Me.grpBoxStats.Location = New System.Drawing.Point(254, 21)
        Me.grpBoxStats.Name = "grpBoxStats"
        Me.grpBoxStats.Size = New System.Drawing.Size(410, 20)
        Me.grpBoxStats.TabIndex = 23
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblElapsedTime.Location = New System.Drawing.Point(233, 0)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(97, 20)
        Me.lblElapsedTime.TabIndex = 8
        Me.lblElapsedTime.Text = "Elapsed Time:   "
        Me.lblElapsedTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblElapsedTimeValue
        '
        Me.lblElapsedTimeValue.BackColor = System.Drawing.Color.AliceBlue
        Me.lblElapsedTimeValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblElapsedTimeValue.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblElapsedTimeValue.Location = New System.Drawing.Point(330, 0)
        Me.lblElapsedTimeValue.Name = "lblElapsedTimeValue"
        Me.lblElapsedTimeValue.Size = New System.Drawing.Size(80, 20)
        Me.lblElapsedTimeValue.TabIndex = 7
        Me.lblElapsedTimeValue.Text = "0:00:00"
        Me.lblElapsedTimeValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSpacer2
        '
        Me.lblSpacer2.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSpacer2.Location = New System.Drawing.Point(176, 0)
        Me.lblSpacer2.Name = "lblSpacer2"
        Me.lblSpacer2.Size = New System.Drawing.Size(12, 20)
        Me.lblSpacer2.TabIndex = 4
        Me.lblSpacer2.Text = "   "
        '
        'lblStatusValue
        '
        Me.lblStatusValue.BackColor = System.Drawing.Color.AliceBlue
        Me.lblStatusValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatusValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblStatusValue.Location = New System.Drawing.Point(79, 0)
        Me.lblStatusValue.Name = "lblStatusValue"
        Me.lblStatusValue.Size = New System.Drawing.Size(97, 20)
        Me.lblStatusValue.TabIndex = 3
        Me.lblStatusValue.Text = ""
        Me.lblStatusValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSpacer
        '
        Me.lblSpacer.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSpacer.Location = New System.Drawing.Point(69, 0)
        Me.lblSpacer.Name = "lblSpacer"
        Me.lblSpacer.Size = New System.Drawing.Size(10, 20)
        Me.lblSpacer.TabIndex = 2
        Me.lblSpacer.Text = "   "
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(69, 20)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Status:   "
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.CadetBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 10)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(664, 6)
        Me.Splitter2.TabIndex = 21
        Me.Splitter2.TabStop = False
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 16)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(664, 5)
        Me.Splitter4.TabIndex = 20
        Me.Splitter4.TabStop = False
        '
        'lblActiveCommandValue
        '
        Me.lblActiveCommandValue.BackColor = System.Drawing.Color.AliceBlue
        Me.lblActiveCommandValue.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblActiveCommandValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActiveCommandValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActiveCommandValue.Location = New System.Drawing.Point(0, 21)
        Me.lblActiveCommandValue.Name = "lblActiveCommandValue"
        Me.lblActiveCommandValue.Size = New System.Drawing.Size(664, 20)
        Me.lblActiveCommandValue.TabIndex = 19
        Me.lblActiveCommandValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(100, 0)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(5, 41)
        Me.Splitter5.TabIndex = 21
        Me.Splitter5.TabStop = False
        '
        'pnlActiveCommandLeft
        '
        Me.pnlActiveCommandLeft.Controls.Add(Me.Splitter6)
        Me.pnlActiveCommandLeft.Controls.Add(Me.Splitter7)
        Me.pnlActiveCommandLeft.Controls.Add(Me.lblCommand)
        Me.pnlActiveCommandLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlActiveCommandLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlActiveCommandLeft.Name = "pnlActiveCommandLeft"
        Me.pnlActiveCommandLeft.Size = New System.Drawing.Size(100, 41)
        Me.pnlActiveCommandLeft.TabIndex = 7
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.CadetBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(0, 10)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(100, 6)
        Me.Splitter6.TabIndex = 21
        Me.Splitter6.TabStop = False
        '
        'Splitter7
        '
        Me.Splitter7.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter7.Enabled = False
        Me.Splitter7.Location = New System.Drawing.Point(0, 16)
        Me.Splitter7.Name = "Splitter7"
        Me.Splitter7.Size = New System.Drawing.Size(100, 5)
        Me.Splitter7.TabIndex = 20
        Me.Splitter7.TabStop = False
        '
        'lblCommand
        '
        Me.lblCommand.BackColor = System.Drawing.Color.Honeydew
        Me.lblCommand.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCommand.Location = New System.Drawing.Point(0, 21)
        Me.lblCommand.Name = "lblCommand"
        Me.lblCommand.Size = New System.Drawing.Size(100, 20)
        Me.lblCommand.TabIndex = 19
        Me.lblCommand.Text = "CTLL_COMMAND_260"
        Me.lblCommand.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter8.Enabled = False
        Me.Splitter8.Location = New System.Drawing.Point(0, 41)
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.Size = New System.Drawing.Size(769, 5)
        Me.Splitter8.TabIndex = 6
        Me.Splitter8.TabStop = False
        '
        'pnlCancel
        '
        Me.pnlCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlCancel.Controls.Add(Me.CtlProgressBar2)
        Me.pnlCancel.Location = New System.Drawing.Point(179, 197)
        Me.pnlCancel.Name = "pnlCancel"
        Me.pnlCancel.Size = New System.Drawing.Size(435, 35)
        Me.pnlCancel.TabIndex = 33
        Me.pnlCancel.Visible = False
        '
        'CtlProgressBar2
        '
        Me.CtlProgressBar2.BandWidthPercentage = CType(0.25!, Single)
        Me.CtlProgressBar2.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlProgressBar2.Location = New System.Drawing.Point(10, 7)
        Me.CtlProgressBar2.Message = "CTLL_CANCELL_261"
        Me.CtlProgressBar2.Name = "CtlProgressBar2"
        Me.CtlProgressBar2.Percentage = 0
        Me.CtlProgressBar2.Size = New System.Drawing.Size(413, 20)
        Me.CtlProgressBar2.Style = BellaNia.ctlProgressBar.eBarStyle.timerdelegate
        Me.CtlProgressBar2.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'UltraListView1
        '
        Me.UltraListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraListView1.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraListView1.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Appearance1.AlphaLevel = CType(255, Short)
        Appearance1.BorderAlpha = Infragistics.Win.Alpha.Opaque
        Appearance1.BorderColor = System.Drawing.Color.Black
        Appearance1.BorderColor2 = System.Drawing.Color.Black
        Me.UltraListView1.ItemSettings.Appearance = Appearance1
        Me.UltraListView1.ItemSettings.HideSelection = False
        Me.UltraListView1.Location = New System.Drawing.Point(0, 46)
        Me.UltraListView1.MainColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraListView1.MainColumn.Key = "Time"
        Me.UltraListView1.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraListView1.MainColumn.Width = 100
        Me.UltraListView1.Name = "UltraListView1"
        Appearance2.AlphaLevel = CType(255, Short)
        Me.UltraListView1.ScrollBarLook.AppearanceHorizontal = Appearance2
        Me.UltraListView1.Size = New System.Drawing.Size(769, 375)
        Me.UltraListView1.TabIndex = 36
        Me.UltraListView1.Text = "UltraListView1"
        Me.UltraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.UltraListView1.ViewSettingsDetails.AllowColumnMoving = False
        Me.UltraListView1.ViewSettingsDetails.AllowColumnSorting = False
        Me.UltraListView1.ViewSettingsDetails.ColumnHeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraListView1.ViewSettingsDetails.ColumnHeaderStyle = Infragistics.Win.HeaderStyle.XPThemed
        Me.UltraListView1.ViewSettingsDetails.ColumnsShowSortIndicators = False
        Me.UltraListView1.ViewSettingsDetails.ImageList = Me.ImageList1
        Me.UltraListView1.ViewSettingsDetails.SubItemTipStyle = Infragistics.Win.UltraWinListView.SubItemTipStyle.FullText
        '
        'ctlListener
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraListView1)
        Me.Controls.Add(Me.pnlCancel)
        Me.Controls.Add(Me.pnlActiveCommand)
        Me.Controls.Add(Me.pnlUtilities)
        Me.Name = "ctlListener"
        Me.Size = New System.Drawing.Size(769, 447)
        Me.pnlUtilities.ResumeLayout(False)
        Me.pnlCancelExit.ResumeLayout(False)
        Me.pnlActiveCommand.ResumeLayout(False)
        Me.pnlActiveCommandRight.ResumeLayout(False)
        Me.grpBoxStats.ResumeLayout(False)
        Me.pnlActiveCommandLeft.ResumeLayout(False)
        Me.pnlCancel.ResumeLayout(False)
        CType(Me.UltraListView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CtlCommLEDs1 As GenericCommManager.ctlCommLEDs
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlUtilities As System.Windows.Forms.Panel
    Friend WithEvents pnlActiveCommand As System.Windows.Forms.Panel
    Friend WithEvents pnlActiveCommandRight As System.Windows.Forms.Panel
    Friend WithEvents btnHide As System.Windows.Forms.Button
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlActiveCommandLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter7 As System.Windows.Forms.Splitter
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    Friend WithEvents Splitter8 As System.Windows.Forms.Splitter
    Private WithEvents ctlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents pnlCancel As System.Windows.Forms.Panel
    Friend WithEvents CtlProgressBar2 As BellaNia.ctlProgressBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UltraListView1 As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnViewAccCommLog As System.Windows.Forms.Button
    Friend WithEvents btnSiCiCommLog As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlCancelExit As System.Windows.Forms.Panel
    Public WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents grpBoxStats As System.Windows.Forms.Panel
    Friend WithEvents lblActiveCommandValue As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents lblSpacer2 As System.Windows.Forms.Label
    Friend WithEvents lblStatusValue As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTimeValue As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label

End Class
