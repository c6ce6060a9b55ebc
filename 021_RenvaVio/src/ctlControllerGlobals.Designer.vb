<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlControllerGlobals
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlControllerGlobals))
        Me.splContStack = New System.Windows.Forms.SplitContainer
        Me.pnlStackLeft = New System.Windows.Forms.Panel
        Me.accModeSmartstackSSG = New System.Windows.Forms.RadioButton
        Me.accModeSmartstack = New System.Windows.Forms.RadioButton
        Me.accModeConventional = New System.Windows.Forms.RadioButton
        Me.pnlStackRight = New System.Windows.Forms.Panel
        Me.udSmartstackssg = New System.Windows.Forms.NumericUpDown
        Me.udSmartstack = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.spltContMain = New System.Windows.Forms.SplitContainer
        Me.lblActualSize = New System.Windows.Forms.Label
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblSeasonAdjust = New System.Windows.Forms.Label
        Me.lblModel = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.pnlActualSize = New System.Windows.Forms.Panel
        Me.lblTrueCount = New System.Windows.Forms.Label
        Me.txtStationCount = New System.Windows.Forms.TextBox
        Me.udSeasonAdjust = New System.Windows.Forms.NumericUpDown
        Me.txtControllerModel = New System.Windows.Forms.TextBox
        Me.txtControllerName = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlStaDelayMainContainer = New System.Windows.Forms.Panel
        Me.pnlStationDelay = New System.Windows.Forms.Panel
        Me.CtlStationDelayInput2 = New RenvaVio.ctlStationDelayInput
        Me.lblTimeFormat = New System.Windows.Forms.Label
        Me.lblStaDelay = New System.Windows.Forms.Label
        Me.CtlCommEnabled1 = New RenvaVio.ctlCommEnabled
        Me.pnlTStrip = New System.Windows.Forms.Panel
        Me.btnChangeSite = New System.Windows.Forms.Button
        Me.btnResetFlags = New System.Windows.Forms.Button
        Me.btnGetStatus = New System.Windows.Forms.Button
        Me.splContStack.Panel1.SuspendLayout()
        Me.splContStack.Panel2.SuspendLayout()
        Me.splContStack.SuspendLayout()
        Me.pnlStackLeft.SuspendLayout()
        Me.pnlStackRight.SuspendLayout()
        CType(Me.udSmartstackssg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udSmartstack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltContMain.Panel1.SuspendLayout()
        Me.spltContMain.Panel2.SuspendLayout()
        Me.spltContMain.SuspendLayout()
        Me.pnlActualSize.SuspendLayout()
        CType(Me.udSeasonAdjust, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStaDelayMainContainer.SuspendLayout()
        Me.pnlStationDelay.SuspendLayout()
        Me.pnlTStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'splContStack
        '
        Me.splContStack.Dock = System.Windows.Forms.DockStyle.Top
        Me.splContStack.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splContStack.IsSplitterFixed = True
        Me.splContStack.Location = New System.Drawing.Point(0, 102)
        Me.splContStack.Name = "splContStack"
        '
        'splContStack.Panel1
        '
        Me.splContStack.Panel1.Controls.Add(Me.pnlStackLeft)
        Me.splContStack.Panel1MinSize = 86
        '
        'splContStack.Panel2
        '
        Me.splContStack.Panel2.Controls.Add(Me.pnlStackRight)
        Me.splContStack.Size = New System.Drawing.Size(237, 60)
        Me.splContStack.SplitterDistance = 100
        Me.splContStack.TabIndex = 23
        '
        'pnlStackLeft
        '
        Me.pnlStackLeft.Controls.Add(Me.accModeSmartstackSSG)
        Me.pnlStackLeft.Controls.Add(Me.accModeSmartstack)
        Me.pnlStackLeft.Controls.Add(Me.accModeConventional)
        Me.pnlStackLeft.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStackLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlStackLeft.Name = "pnlStackLeft"
        Me.pnlStackLeft.Size = New System.Drawing.Size(100, 61)
        Me.pnlStackLeft.TabIndex = 52
        '
        'accModeSmartstackSSG
        '
        Me.accModeSmartstackSSG.BackColor = System.Drawing.Color.Transparent
        Me.accModeSmartstackSSG.Dock = System.Windows.Forms.DockStyle.Top
        Me.accModeSmartstackSSG.Location = New System.Drawing.Point(0, 40)
        Me.accModeSmartstackSSG.Name = "accModeSmartstackSSG"
        Me.accModeSmartstackSSG.Size = New System.Drawing.Size(100, 20)
        Me.accModeSmartstackSSG.TabIndex = 22
        Me.accModeSmartstackSSG.TabStop = True
        Me.accModeSmartstackSSG.Text = "SYNC_SSGSMAR_675"
        Me.accModeSmartstackSSG.UseVisualStyleBackColor = False
        '
        'accModeSmartstack
        '
        Me.accModeSmartstack.BackColor = System.Drawing.Color.Transparent
        Me.accModeSmartstack.Dock = System.Windows.Forms.DockStyle.Top
        Me.accModeSmartstack.Location = New System.Drawing.Point(0, 20)
        Me.accModeSmartstack.Name = "accModeSmartstack"
        Me.accModeSmartstack.Size = New System.Drawing.Size(100, 20)
        Me.accModeSmartstack.TabIndex = 21
        Me.accModeSmartstack.TabStop = True
        Me.accModeSmartstack.Text = "SYNC_SMARTST_674"
        Me.accModeSmartstack.UseVisualStyleBackColor = False
        '
        'accModeConventional
        '
        Me.accModeConventional.BackColor = System.Drawing.Color.Transparent
        Me.accModeConventional.Dock = System.Windows.Forms.DockStyle.Top
        Me.accModeConventional.Location = New System.Drawing.Point(0, 0)
        Me.accModeConventional.Name = "accModeConventional"
        Me.accModeConventional.Size = New System.Drawing.Size(100, 20)
        Me.accModeConventional.TabIndex = 13
        Me.accModeConventional.TabStop = True
        Me.accModeConventional.Text = "CTLC_STACKOV_1283"
        Me.accModeConventional.UseVisualStyleBackColor = False
        '
        'pnlStackRight
        '
        Me.pnlStackRight.Controls.Add(Me.udSmartstackssg)
        Me.pnlStackRight.Controls.Add(Me.udSmartstack)
        Me.pnlStackRight.Controls.Add(Me.Label1)
        Me.pnlStackRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStackRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlStackRight.Name = "pnlStackRight"
        Me.pnlStackRight.Size = New System.Drawing.Size(133, 61)
        Me.pnlStackRight.TabIndex = 52
        '
        'udSmartstackssg
        '
        Me.udSmartstackssg.Dock = System.Windows.Forms.DockStyle.Top
        Me.udSmartstackssg.Location = New System.Drawing.Point(0, 40)
        Me.udSmartstackssg.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.udSmartstackssg.Name = "udSmartstackssg"
        Me.udSmartstackssg.Size = New System.Drawing.Size(133, 20)
        Me.udSmartstackssg.TabIndex = 33
        Me.udSmartstackssg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'udSmartstack
        '
        Me.udSmartstack.Dock = System.Windows.Forms.DockStyle.Top
        Me.udSmartstack.Location = New System.Drawing.Point(0, 20)
        Me.udSmartstack.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.udSmartstack.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udSmartstack.Name = "udSmartstack"
        Me.udSmartstack.Size = New System.Drawing.Size(133, 20)
        Me.udSmartstack.TabIndex = 32
        Me.udSmartstack.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSmartstack.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 20)
        Me.Label1.TabIndex = 21
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spltContMain
        '
        Me.spltContMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltContMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltContMain.IsSplitterFixed = True
        Me.spltContMain.Location = New System.Drawing.Point(0, 0)
        Me.spltContMain.Name = "spltContMain"
        '
        'spltContMain.Panel1
        '
        Me.spltContMain.Panel1.Controls.Add(Me.lblActualSize)
        Me.spltContMain.Panel1.Controls.Add(Me.lblSize)
        Me.spltContMain.Panel1.Controls.Add(Me.lblSeasonAdjust)
        Me.spltContMain.Panel1.Controls.Add(Me.lblModel)
        Me.spltContMain.Panel1.Controls.Add(Me.lblName)
        Me.spltContMain.Panel1MinSize = 86
        '
        'spltContMain.Panel2
        '
        Me.spltContMain.Panel2.Controls.Add(Me.pnlActualSize)
        Me.spltContMain.Panel2.Controls.Add(Me.txtStationCount)
        Me.spltContMain.Panel2.Controls.Add(Me.udSeasonAdjust)
        Me.spltContMain.Panel2.Controls.Add(Me.txtControllerModel)
        Me.spltContMain.Panel2.Controls.Add(Me.txtControllerName)
        Me.spltContMain.Size = New System.Drawing.Size(237, 102)
        Me.spltContMain.SplitterDistance = 100
        Me.spltContMain.TabIndex = 22
        '
        'lblActualSize
        '
        Me.lblActualSize.BackColor = System.Drawing.Color.Transparent
        Me.lblActualSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblActualSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActualSize.Location = New System.Drawing.Point(0, 80)
        Me.lblActualSize.Name = "lblActualSize"
        Me.lblActualSize.Size = New System.Drawing.Size(100, 22)
        Me.lblActualSize.TabIndex = 19
        Me.lblActualSize.Text = "CTLC_ACTUALS_1289"
        Me.lblActualSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSize
        '
        Me.lblSize.BackColor = System.Drawing.Color.Transparent
        Me.lblSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSize.Location = New System.Drawing.Point(0, 60)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(100, 20)
        Me.lblSize.TabIndex = 18
        Me.lblSize.Text = "CTLC_STATION_1290"
        Me.lblSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSeasonAdjust
        '
        Me.lblSeasonAdjust.BackColor = System.Drawing.Color.Transparent
        Me.lblSeasonAdjust.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSeasonAdjust.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSeasonAdjust.Location = New System.Drawing.Point(0, 40)
        Me.lblSeasonAdjust.Name = "lblSeasonAdjust"
        Me.lblSeasonAdjust.Size = New System.Drawing.Size(100, 20)
        Me.lblSeasonAdjust.TabIndex = 16
        Me.lblSeasonAdjust.Text = "CTLC_SEASONA_1291"
        Me.lblSeasonAdjust.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblModel
        '
        Me.lblModel.BackColor = System.Drawing.Color.Transparent
        Me.lblModel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblModel.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblModel.Location = New System.Drawing.Point(0, 20)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(100, 20)
        Me.lblModel.TabIndex = 14
        Me.lblModel.Text = "FRMC_TYPE_301"
        Me.lblModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.TabIndex = 11
        Me.lblName.Text = "CTLA_NAME_1226"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlActualSize
        '
        Me.pnlActualSize.Controls.Add(Me.lblTrueCount)
        Me.pnlActualSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActualSize.Location = New System.Drawing.Point(0, 80)
        Me.pnlActualSize.Name = "pnlActualSize"
        Me.pnlActualSize.Size = New System.Drawing.Size(133, 20)
        Me.pnlActualSize.TabIndex = 20
        '
        'lblTrueCount
        '
        Me.lblTrueCount.BackColor = System.Drawing.Color.Honeydew
        Me.lblTrueCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTrueCount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTrueCount.Location = New System.Drawing.Point(0, 0)
        Me.lblTrueCount.Name = "lblTrueCount"
        Me.lblTrueCount.Size = New System.Drawing.Size(133, 20)
        Me.lblTrueCount.TabIndex = 22
        Me.lblTrueCount.Text = "CTLC_NA_2149"
        Me.lblTrueCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStationCount
        '
        Me.txtStationCount.BackColor = System.Drawing.Color.LightSteelBlue
        Me.txtStationCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtStationCount.Location = New System.Drawing.Point(0, 60)
        Me.txtStationCount.Name = "txtStationCount"
        Me.txtStationCount.ReadOnly = True
        Me.txtStationCount.Size = New System.Drawing.Size(133, 20)
        Me.txtStationCount.TabIndex = 19
        Me.txtStationCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'udSeasonAdjust
        '
        Me.udSeasonAdjust.Dock = System.Windows.Forms.DockStyle.Top
        Me.udSeasonAdjust.Location = New System.Drawing.Point(0, 40)
        Me.udSeasonAdjust.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.udSeasonAdjust.Name = "udSeasonAdjust"
        Me.udSeasonAdjust.Size = New System.Drawing.Size(133, 20)
        Me.udSeasonAdjust.TabIndex = 12
        Me.udSeasonAdjust.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtControllerModel
        '
        Me.txtControllerModel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.txtControllerModel.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtControllerModel.Enabled = False
        Me.txtControllerModel.Location = New System.Drawing.Point(0, 20)
        Me.txtControllerModel.Name = "txtControllerModel"
        Me.txtControllerModel.ReadOnly = True
        Me.txtControllerModel.Size = New System.Drawing.Size(133, 20)
        Me.txtControllerModel.TabIndex = 11
        Me.txtControllerModel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtControllerName
        '
        Me.txtControllerName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtControllerName.Location = New System.Drawing.Point(0, 0)
        Me.txtControllerName.Name = "txtControllerName"
        Me.txtControllerName.Size = New System.Drawing.Size(133, 20)
        Me.txtControllerName.TabIndex = 2
        Me.txtControllerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlStaDelayMainContainer
        '
        Me.pnlStaDelayMainContainer.Controls.Add(Me.pnlStationDelay)
        Me.pnlStaDelayMainContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStaDelayMainContainer.Location = New System.Drawing.Point(0, 162)
        Me.pnlStaDelayMainContainer.Name = "pnlStaDelayMainContainer"
        Me.pnlStaDelayMainContainer.Size = New System.Drawing.Size(237, 18)
        Me.pnlStaDelayMainContainer.TabIndex = 54
        '
        'pnlStationDelay
        '
        Me.pnlStationDelay.Controls.Add(Me.CtlStationDelayInput2)
        Me.pnlStationDelay.Controls.Add(Me.lblTimeFormat)
        Me.pnlStationDelay.Controls.Add(Me.lblStaDelay)
        Me.pnlStationDelay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStationDelay.Location = New System.Drawing.Point(0, 0)
        Me.pnlStationDelay.Name = "pnlStationDelay"
        Me.pnlStationDelay.Size = New System.Drawing.Size(237, 18)
        Me.pnlStationDelay.TabIndex = 29
        '
        'CtlStationDelayInput2
        '
        Me.CtlStationDelayInput2.Controller = Nothing
        Me.CtlStationDelayInput2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStationDelayInput2.Location = New System.Drawing.Point(136, 0)
        Me.CtlStationDelayInput2.Name = "CtlStationDelayInput2"
        Me.CtlStationDelayInput2.Program = Nothing
        Me.CtlStationDelayInput2.RoundToIncrement = True
        Me.CtlStationDelayInput2.Size = New System.Drawing.Size(101, 18)
        Me.CtlStationDelayInput2.StationDelayType = RenvaVio.ctlStationDelayInput.StationDelayType_e.ProgramLevel
        Me.CtlStationDelayInput2.TabIndex = 24
        Me.CtlStationDelayInput2.Value = System.TimeSpan.Parse("00:00:00")
        '
        'lblTimeFormat
        '
        Me.lblTimeFormat.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTimeFormat.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTimeFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeFormat.Location = New System.Drawing.Point(66, 0)
        Me.lblTimeFormat.Name = "lblTimeFormat"
        Me.lblTimeFormat.Size = New System.Drawing.Size(70, 18)
        Me.lblTimeFormat.TabIndex = 23
        Me.lblTimeFormat.Text = "CTLC_MMSS_1284"
        Me.lblTimeFormat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStaDelay
        '
        Me.lblStaDelay.BackColor = System.Drawing.Color.Transparent
        Me.lblStaDelay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStaDelay.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblStaDelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaDelay.Location = New System.Drawing.Point(0, 0)
        Me.lblStaDelay.Name = "lblStaDelay"
        Me.lblStaDelay.Size = New System.Drawing.Size(66, 18)
        Me.lblStaDelay.TabIndex = 20
        Me.lblStaDelay.Text = "CTLC_STATION_1285"
        Me.lblStaDelay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlCommEnabled1
        '
        Me.CtlCommEnabled1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlCommEnabled1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlCommEnabled1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlCommEnabled1.Location = New System.Drawing.Point(0, 180)
        Me.CtlCommEnabled1.Name = "CtlCommEnabled1"
        Me.CtlCommEnabled1.SelectedObject = Nothing
        Me.CtlCommEnabled1.Size = New System.Drawing.Size(237, 21)
        Me.CtlCommEnabled1.TabIndex = 55
        '
        'pnlTStrip
        '
        Me.pnlTStrip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTStrip.Controls.Add(Me.btnChangeSite)
        Me.pnlTStrip.Controls.Add(Me.btnResetFlags)
        Me.pnlTStrip.Controls.Add(Me.btnGetStatus)
        Me.pnlTStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTStrip.Location = New System.Drawing.Point(0, 201)
        Me.pnlTStrip.Name = "pnlTStrip"
        Me.pnlTStrip.Size = New System.Drawing.Size(237, 28)
        Me.pnlTStrip.TabIndex = 56
        '
        'btnChangeSite
        '
        Me.btnChangeSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnChangeSite.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnChangeSite.FlatAppearance.BorderSize = 2
        Me.btnChangeSite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChangeSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeSite.Image = CType(resources.GetObject("btnChangeSite.Image"), System.Drawing.Image)
        Me.btnChangeSite.Location = New System.Drawing.Point(90, 0)
        Me.btnChangeSite.Name = "btnChangeSite"
        Me.btnChangeSite.Size = New System.Drawing.Size(45, 26)
        Me.btnChangeSite.TabIndex = 40
        Me.btnChangeSite.UseVisualStyleBackColor = True
        '
        'btnResetFlags
        '
        Me.btnResetFlags.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnResetFlags.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnResetFlags.FlatAppearance.BorderSize = 2
        Me.btnResetFlags.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetFlags.Image = CType(resources.GetObject("btnResetFlags.Image"), System.Drawing.Image)
        Me.btnResetFlags.Location = New System.Drawing.Point(45, 0)
        Me.btnResetFlags.Name = "btnResetFlags"
        Me.btnResetFlags.Size = New System.Drawing.Size(45, 26)
        Me.btnResetFlags.TabIndex = 22
        Me.btnResetFlags.UseVisualStyleBackColor = True
        Me.btnResetFlags.Visible = False
        '
        'btnGetStatus
        '
        Me.btnGetStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnGetStatus.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnGetStatus.FlatAppearance.BorderSize = 2
        Me.btnGetStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetStatus.Image = CType(resources.GetObject("btnGetStatus.Image"), System.Drawing.Image)
        Me.btnGetStatus.Location = New System.Drawing.Point(0, 0)
        Me.btnGetStatus.Name = "btnGetStatus"
        Me.btnGetStatus.Size = New System.Drawing.Size(45, 26)
        Me.btnGetStatus.TabIndex = 38
        '
        'ctlControllerGlobals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTStrip)
        Me.Controls.Add(Me.CtlCommEnabled1)
        Me.Controls.Add(Me.pnlStaDelayMainContainer)
        Me.Controls.Add(Me.splContStack)
        Me.Controls.Add(Me.spltContMain)
        Me.Name = "ctlControllerGlobals"
        Me.Size = New System.Drawing.Size(237, 457)
        Me.splContStack.Panel1.ResumeLayout(False)
        Me.splContStack.Panel2.ResumeLayout(False)
        Me.splContStack.ResumeLayout(False)
        Me.pnlStackLeft.ResumeLayout(False)
        Me.pnlStackRight.ResumeLayout(False)
        CType(Me.udSmartstackssg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udSmartstack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltContMain.Panel1.ResumeLayout(False)
        Me.spltContMain.Panel2.ResumeLayout(False)
        Me.spltContMain.Panel2.PerformLayout()
        Me.spltContMain.ResumeLayout(False)
        Me.pnlActualSize.ResumeLayout(False)
        CType(Me.udSeasonAdjust, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStaDelayMainContainer.ResumeLayout(False)
        Me.pnlStationDelay.ResumeLayout(False)
        Me.pnlTStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spltContMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lblSeasonAdjust As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents udSeasonAdjust As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtControllerModel As System.Windows.Forms.TextBox
    Friend WithEvents txtControllerName As System.Windows.Forms.TextBox
    Friend WithEvents lblActualSize As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents pnlActualSize As System.Windows.Forms.Panel
    Friend WithEvents lblTrueCount As System.Windows.Forms.Label
    Friend WithEvents txtStationCount As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents accModeConventional As System.Windows.Forms.RadioButton
    Friend WithEvents accModeSmartstackSSG As System.Windows.Forms.RadioButton
    Friend WithEvents accModeSmartstack As System.Windows.Forms.RadioButton
    Friend WithEvents udSmartstackssg As System.Windows.Forms.NumericUpDown
    Friend WithEvents udSmartstack As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents splContStack As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlStackLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlStackRight As System.Windows.Forms.Panel
    Friend WithEvents pnlStaDelayMainContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlStationDelay As System.Windows.Forms.Panel
    Friend WithEvents CtlStationDelayInput2 As RenvaVio.ctlStationDelayInput
    Friend WithEvents lblTimeFormat As System.Windows.Forms.Label
    Friend WithEvents lblStaDelay As System.Windows.Forms.Label
    Friend WithEvents CtlCommEnabled1 As RenvaVio.ctlCommEnabled
    Friend WithEvents pnlTStrip As System.Windows.Forms.Panel
    Friend WithEvents btnChangeSite As System.Windows.Forms.Button
    Friend WithEvents btnResetFlags As System.Windows.Forms.Button
    Friend WithEvents btnGetStatus As System.Windows.Forms.Button
End Class
