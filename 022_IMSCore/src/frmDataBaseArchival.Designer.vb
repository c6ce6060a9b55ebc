<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataBaseArchival
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataBaseArchival))
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pbxAl = New System.Windows.Forms.PictureBox
        Me.lblBackup = New System.Windows.Forms.Label
        Me.lblSize = New System.Windows.Forms.Label
        Me.mbFlowHistories = New System.Windows.Forms.Label
        Me.mbHistEves = New System.Windows.Forms.Label
        Me.mbCommReport = New System.Windows.Forms.Label
        Me.mbETHistories = New System.Windows.Forms.Label
        Me.mbFlowDetail = New System.Windows.Forms.Label
        Me.mbStationLog = New System.Windows.Forms.Label
        Me.mbAlarms = New System.Windows.Forms.Label
        Me.chkFlowHistories = New System.Windows.Forms.CheckBox
        Me.chkHistoricalEvents = New System.Windows.Forms.CheckBox
        Me.chkETData = New System.Windows.Forms.CheckBox
        Me.chkCommReports = New System.Windows.Forms.CheckBox
        Me.chkStationLog = New System.Windows.Forms.CheckBox
        Me.chkACCFlowDetailDataPoints = New System.Windows.Forms.CheckBox
        Me.chkAlarms = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.pbxBackup = New System.Windows.Forms.PictureBox
        Me.pbxSL = New System.Windows.Forms.PictureBox
        Me.pbxFH = New System.Windows.Forms.PictureBox
        Me.pbxHist = New System.Windows.Forms.PictureBox
        Me.pbxCR = New System.Windows.Forms.PictureBox
        Me.pbxFDD = New System.Windows.Forms.PictureBox
        Me.pbxET = New System.Windows.Forms.PictureBox
        Me.grpBoxOptions = New Infragistics.Win.Misc.UltraGroupBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.grpOptions = New Infragistics.Win.Misc.UltraGroupBox
        Me.chkBackupFirst = New System.Windows.Forms.CheckBox
        Me.radAll = New System.Windows.Forms.RadioButton
        Me.radAge = New System.Windows.Forms.RadioButton
        Me.lblMonths = New System.Windows.Forms.Label
        Me.cboAge = New System.Windows.Forms.ComboBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.lblTime = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnArchive = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        CType(Me.pbxAl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pbxBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxSL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxFH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxHist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxCR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxFDD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxET, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBoxOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxOptions.SuspendLayout()
        CType(Me.grpOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptions.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(3, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(608, 5)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'pbxAl
        '
        Me.pbxAl.BackColor = System.Drawing.Color.Transparent
        Me.pbxAl.Image = CType(resources.GetObject("pbxAl.Image"), System.Drawing.Image)
        Me.pbxAl.Location = New System.Drawing.Point(5, 5)
        Me.pbxAl.Name = "pbxAl"
        Me.pbxAl.Size = New System.Drawing.Size(14, 18)
        Me.pbxAl.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxAl.TabIndex = 13
        Me.pbxAl.TabStop = False
        Me.pbxAl.Visible = False
        '
        'lblBackup
        '
        Me.lblBackup.AutoSize = True
        Me.lblBackup.BackColor = System.Drawing.Color.Transparent
        Me.lblBackup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBackup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackup.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblBackup.Location = New System.Drawing.Point(27, 198)
        Me.lblBackup.Name = "lblBackup"
        Me.lblBackup.Size = New System.Drawing.Size(427, 28)
        Me.lblBackup.TabIndex = 12
        Me.lblBackup.Text = "Performing backup"
        Me.lblBackup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBackup.Visible = False
        '
        'lblSize
        '
        Me.lblSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSize.AutoSize = True
        Me.lblSize.Location = New System.Drawing.Point(490, 5)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(52, 13)
        Me.lblSize.TabIndex = 10
        Me.lblSize.Text = "Size (MB)"
        '
        'mbFlowHistories
        '
        Me.mbFlowHistories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbFlowHistories.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbFlowHistories.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbFlowHistories.Location = New System.Drawing.Point(462, 114)
        Me.mbFlowHistories.Name = "mbFlowHistories"
        Me.mbFlowHistories.Size = New System.Drawing.Size(77, 18)
        Me.mbFlowHistories.TabIndex = 9
        '
        'mbHistEves
        '
        Me.mbHistEves.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbHistEves.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbHistEves.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbHistEves.Location = New System.Drawing.Point(462, 86)
        Me.mbHistEves.Name = "mbHistEves"
        Me.mbHistEves.Size = New System.Drawing.Size(77, 18)
        Me.mbHistEves.TabIndex = 8
        '
        'mbCommReport
        '
        Me.mbCommReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbCommReport.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbCommReport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbCommReport.Location = New System.Drawing.Point(462, 58)
        Me.mbCommReport.Name = "mbCommReport"
        Me.mbCommReport.Size = New System.Drawing.Size(77, 18)
        Me.mbCommReport.TabIndex = 7
        '
        'mbETHistories
        '
        Me.mbETHistories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbETHistories.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbETHistories.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbETHistories.Location = New System.Drawing.Point(462, 170)
        Me.mbETHistories.Name = "mbETHistories"
        Me.mbETHistories.Size = New System.Drawing.Size(77, 18)
        Me.mbETHistories.TabIndex = 6
        '
        'mbFlowDetail
        '
        Me.mbFlowDetail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbFlowDetail.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbFlowDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbFlowDetail.Location = New System.Drawing.Point(462, 30)
        Me.mbFlowDetail.Name = "mbFlowDetail"
        Me.mbFlowDetail.Size = New System.Drawing.Size(77, 18)
        Me.mbFlowDetail.TabIndex = 6
        '
        'mbStationLog
        '
        Me.mbStationLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbStationLog.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbStationLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbStationLog.Location = New System.Drawing.Point(462, 142)
        Me.mbStationLog.Name = "mbStationLog"
        Me.mbStationLog.Size = New System.Drawing.Size(77, 18)
        Me.mbStationLog.TabIndex = 5
        '
        'mbAlarms
        '
        Me.mbAlarms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mbAlarms.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mbAlarms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mbAlarms.Location = New System.Drawing.Point(462, 2)
        Me.mbAlarms.Name = "mbAlarms"
        Me.mbAlarms.Size = New System.Drawing.Size(77, 18)
        Me.mbAlarms.TabIndex = 5
        '
        'chkFlowHistories
        '
        Me.chkFlowHistories.AutoSize = True
        Me.chkFlowHistories.Checked = True
        Me.chkFlowHistories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFlowHistories.Location = New System.Drawing.Point(27, 117)
        Me.chkFlowHistories.Name = "chkFlowHistories"
        Me.chkFlowHistories.Size = New System.Drawing.Size(91, 17)
        Me.chkFlowHistories.TabIndex = 4
        Me.chkFlowHistories.Text = "Flow Histories"
        Me.chkFlowHistories.UseVisualStyleBackColor = True
        '
        'chkHistoricalEvents
        '
        Me.chkHistoricalEvents.AutoSize = True
        Me.chkHistoricalEvents.Checked = True
        Me.chkHistoricalEvents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHistoricalEvents.Location = New System.Drawing.Point(27, 89)
        Me.chkHistoricalEvents.Name = "chkHistoricalEvents"
        Me.chkHistoricalEvents.Size = New System.Drawing.Size(105, 17)
        Me.chkHistoricalEvents.TabIndex = 3
        Me.chkHistoricalEvents.Text = "Historical Events"
        Me.chkHistoricalEvents.UseVisualStyleBackColor = True
        '
        'chkETData
        '
        Me.chkETData.AutoSize = True
        Me.chkETData.Checked = True
        Me.chkETData.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkETData.Location = New System.Drawing.Point(27, 173)
        Me.chkETData.Name = "chkETData"
        Me.chkETData.Size = New System.Drawing.Size(83, 17)
        Me.chkETData.TabIndex = 1
        Me.chkETData.Text = "ET Histories"
        Me.chkETData.UseVisualStyleBackColor = True
        '
        'chkCommReports
        '
        Me.chkCommReports.AutoSize = True
        Me.chkCommReports.Checked = True
        Me.chkCommReports.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCommReports.Location = New System.Drawing.Point(27, 61)
        Me.chkCommReports.Name = "chkCommReports"
        Me.chkCommReports.Size = New System.Drawing.Size(138, 17)
        Me.chkCommReports.TabIndex = 2
        Me.chkCommReports.Text = "Communication Reports"
        Me.chkCommReports.UseVisualStyleBackColor = True
        '
        'chkStationLog
        '
        Me.chkStationLog.AutoSize = True
        Me.chkStationLog.Checked = True
        Me.chkStationLog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStationLog.Location = New System.Drawing.Point(27, 145)
        Me.chkStationLog.Name = "chkStationLog"
        Me.chkStationLog.Size = New System.Drawing.Size(80, 17)
        Me.chkStationLog.TabIndex = 0
        Me.chkStationLog.Text = "Station Log"
        Me.chkStationLog.UseVisualStyleBackColor = True
        '
        'chkACCFlowDetailDataPoints
        '
        Me.chkACCFlowDetailDataPoints.AutoSize = True
        Me.chkACCFlowDetailDataPoints.Checked = True
        Me.chkACCFlowDetailDataPoints.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkACCFlowDetailDataPoints.Location = New System.Drawing.Point(27, 33)
        Me.chkACCFlowDetailDataPoints.Name = "chkACCFlowDetailDataPoints"
        Me.chkACCFlowDetailDataPoints.Size = New System.Drawing.Size(104, 17)
        Me.chkACCFlowDetailDataPoints.TabIndex = 1
        Me.chkACCFlowDetailDataPoints.Text = "Flow Detail Data"
        Me.chkACCFlowDetailDataPoints.UseVisualStyleBackColor = True
        '
        'chkAlarms
        '
        Me.chkAlarms.AutoSize = True
        Me.chkAlarms.Checked = True
        Me.chkAlarms.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAlarms.Location = New System.Drawing.Point(27, 5)
        Me.chkAlarms.Name = "chkAlarms"
        Me.chkAlarms.Size = New System.Drawing.Size(57, 17)
        Me.chkAlarms.TabIndex = 0
        Me.chkAlarms.Text = "Alarms"
        Me.chkAlarms.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.07821!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.92179!))
        Me.TableLayoutPanel1.Controls.Add(Me.pbxBackup, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblBackup, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxSL, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxFH, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxHist, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxCR, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxFDD, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mbAlarms, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxAl, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.mbFlowDetail, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mbCommReport, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mbHistEves, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFlowHistories, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkStationLog, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.chkHistoricalEvents, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mbFlowHistories, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.mbStationLog, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCommReports, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkAlarms, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkACCFlowDetailDataPoints, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkETData, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.pbxET, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.mbETHistories, 2, 6)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(29, 21)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(544, 228)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'pbxBackup
        '
        Me.pbxBackup.BackColor = System.Drawing.Color.Transparent
        Me.pbxBackup.Image = CType(resources.GetObject("pbxBackup.Image"), System.Drawing.Image)
        Me.pbxBackup.Location = New System.Drawing.Point(5, 201)
        Me.pbxBackup.Name = "pbxBackup"
        Me.pbxBackup.Size = New System.Drawing.Size(14, 18)
        Me.pbxBackup.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxBackup.TabIndex = 20
        Me.pbxBackup.TabStop = False
        Me.pbxBackup.Visible = False
        '
        'pbxSL
        '
        Me.pbxSL.BackColor = System.Drawing.Color.Transparent
        Me.pbxSL.Image = CType(resources.GetObject("pbxSL.Image"), System.Drawing.Image)
        Me.pbxSL.Location = New System.Drawing.Point(5, 145)
        Me.pbxSL.Name = "pbxSL"
        Me.pbxSL.Size = New System.Drawing.Size(14, 18)
        Me.pbxSL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxSL.TabIndex = 18
        Me.pbxSL.TabStop = False
        Me.pbxSL.Visible = False
        '
        'pbxFH
        '
        Me.pbxFH.BackColor = System.Drawing.Color.Transparent
        Me.pbxFH.Image = CType(resources.GetObject("pbxFH.Image"), System.Drawing.Image)
        Me.pbxFH.Location = New System.Drawing.Point(5, 117)
        Me.pbxFH.Name = "pbxFH"
        Me.pbxFH.Size = New System.Drawing.Size(14, 18)
        Me.pbxFH.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxFH.TabIndex = 17
        Me.pbxFH.TabStop = False
        Me.pbxFH.Visible = False
        '
        'pbxHist
        '
        Me.pbxHist.BackColor = System.Drawing.Color.Transparent
        Me.pbxHist.Image = CType(resources.GetObject("pbxHist.Image"), System.Drawing.Image)
        Me.pbxHist.Location = New System.Drawing.Point(5, 89)
        Me.pbxHist.Name = "pbxHist"
        Me.pbxHist.Size = New System.Drawing.Size(14, 18)
        Me.pbxHist.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxHist.TabIndex = 16
        Me.pbxHist.TabStop = False
        Me.pbxHist.Visible = False
        '
        'pbxCR
        '
        Me.pbxCR.BackColor = System.Drawing.Color.Transparent
        Me.pbxCR.Image = CType(resources.GetObject("pbxCR.Image"), System.Drawing.Image)
        Me.pbxCR.Location = New System.Drawing.Point(5, 61)
        Me.pbxCR.Name = "pbxCR"
        Me.pbxCR.Size = New System.Drawing.Size(14, 18)
        Me.pbxCR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxCR.TabIndex = 15
        Me.pbxCR.TabStop = False
        Me.pbxCR.Visible = False
        '
        'pbxFDD
        '
        Me.pbxFDD.BackColor = System.Drawing.Color.Transparent
        Me.pbxFDD.Image = CType(resources.GetObject("pbxFDD.Image"), System.Drawing.Image)
        Me.pbxFDD.Location = New System.Drawing.Point(5, 33)
        Me.pbxFDD.Name = "pbxFDD"
        Me.pbxFDD.Size = New System.Drawing.Size(14, 18)
        Me.pbxFDD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxFDD.TabIndex = 14
        Me.pbxFDD.TabStop = False
        Me.pbxFDD.Visible = False
        '
        'pbxET
        '
        Me.pbxET.BackColor = System.Drawing.Color.Transparent
        Me.pbxET.Image = CType(resources.GetObject("pbxET.Image"), System.Drawing.Image)
        Me.pbxET.Location = New System.Drawing.Point(5, 173)
        Me.pbxET.Name = "pbxET"
        Me.pbxET.Size = New System.Drawing.Size(14, 18)
        Me.pbxET.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxET.TabIndex = 19
        Me.pbxET.TabStop = False
        Me.pbxET.Visible = False
        '
        'grpBoxOptions
        '
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grpBoxOptions.Appearance = Appearance4
        Me.grpBoxOptions.Controls.Add(Me.lblSize)
        Me.grpBoxOptions.Controls.Add(Me.TableLayoutPanel1)
        Me.grpBoxOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxOptions.Location = New System.Drawing.Point(3, 8)
        Me.grpBoxOptions.Name = "grpBoxOptions"
        Me.grpBoxOptions.Size = New System.Drawing.Size(608, 273)
        Me.grpBoxOptions.TabIndex = 104
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(3, 281)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(608, 5)
        Me.Splitter3.TabIndex = 108
        Me.Splitter3.TabStop = False
        '
        'grpOptions
        '
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance5.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grpOptions.Appearance = Appearance5
        Me.grpOptions.Controls.Add(Me.chkBackupFirst)
        Me.grpOptions.Controls.Add(Me.radAll)
        Me.grpOptions.Controls.Add(Me.radAge)
        Me.grpOptions.Controls.Add(Me.lblMonths)
        Me.grpOptions.Controls.Add(Me.cboAge)
        Me.grpOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpOptions.Location = New System.Drawing.Point(3, 286)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(608, 87)
        Me.grpOptions.TabIndex = 110
        '
        'chkBackupFirst
        '
        Me.chkBackupFirst.AutoSize = True
        Me.chkBackupFirst.BackColor = System.Drawing.Color.Transparent
        Me.chkBackupFirst.Checked = True
        Me.chkBackupFirst.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBackupFirst.Location = New System.Drawing.Point(36, 43)
        Me.chkBackupFirst.Name = "chkBackupFirst"
        Me.chkBackupFirst.Size = New System.Drawing.Size(129, 17)
        Me.chkBackupFirst.TabIndex = 10
        Me.chkBackupFirst.Text = "Backup database first"
        Me.chkBackupFirst.UseVisualStyleBackColor = False
        '
        'radAll
        '
        Me.radAll.AutoSize = True
        Me.radAll.BackColor = System.Drawing.Color.Transparent
        Me.radAll.Checked = True
        Me.radAll.Location = New System.Drawing.Point(36, 16)
        Me.radAll.Name = "radAll"
        Me.radAll.Size = New System.Drawing.Size(79, 17)
        Me.radAll.TabIndex = 5
        Me.radAll.TabStop = True
        Me.radAll.Text = "All Records"
        Me.radAll.UseVisualStyleBackColor = False
        '
        'radAge
        '
        Me.radAge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radAge.AutoSize = True
        Me.radAge.BackColor = System.Drawing.Color.Transparent
        Me.radAge.Location = New System.Drawing.Point(263, 16)
        Me.radAge.Name = "radAge"
        Me.radAge.Size = New System.Drawing.Size(115, 17)
        Me.radAge.TabIndex = 6
        Me.radAge.Text = "Records older than"
        Me.radAge.UseVisualStyleBackColor = False
        '
        'lblMonths
        '
        Me.lblMonths.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMonths.AutoSize = True
        Me.lblMonths.BackColor = System.Drawing.Color.Transparent
        Me.lblMonths.Location = New System.Drawing.Point(505, 15)
        Me.lblMonths.Name = "lblMonths"
        Me.lblMonths.Size = New System.Drawing.Size(41, 13)
        Me.lblMonths.TabIndex = 8
        Me.lblMonths.Text = "months"
        '
        'cboAge
        '
        Me.cboAge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAge.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cboAge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAge.Enabled = False
        Me.cboAge.FormattingEnabled = True
        Me.cboAge.Location = New System.Drawing.Point(422, 12)
        Me.cboAge.Name = "cboAge"
        Me.cboAge.Size = New System.Drawing.Size(62, 21)
        Me.cboAge.TabIndex = 7
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(3, 373)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(608, 5)
        Me.Splitter2.TabIndex = 112
        Me.Splitter2.TabStop = False
        '
        'UltraGroupBox1
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance3.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.Appearance = Appearance3
        Me.UltraGroupBox1.Controls.Add(Me.lblElapsedTime)
        Me.UltraGroupBox1.Controls.Add(Me.lblTime)
        Me.UltraGroupBox1.Controls.Add(Me.ProgressBar1)
        Me.UltraGroupBox1.Controls.Add(Me.btnArchive)
        Me.UltraGroupBox1.Controls.Add(Me.btnExit)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraGroupBox1.Location = New System.Drawing.Point(3, 378)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(608, 114)
        Me.UltraGroupBox1.TabIndex = 113
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.BackColor = System.Drawing.Color.Transparent
        Me.lblElapsedTime.Location = New System.Drawing.Point(26, 79)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(74, 13)
        Me.lblElapsedTime.TabIndex = 102
        Me.lblElapsedTime.Text = "Elapsed Time:"
        Me.lblElapsedTime.Visible = False
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.White
        Me.lblTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTime.Location = New System.Drawing.Point(134, 75)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(105, 17)
        Me.lblTime.TabIndex = 103
        Me.lblTime.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.BackColor = System.Drawing.Color.Gainsboro
        Me.ProgressBar1.ForeColor = System.Drawing.Color.LightSlateGray
        Me.ProgressBar1.Location = New System.Drawing.Point(29, 32)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(428, 21)
        Me.ProgressBar1.TabIndex = 102
        '
        'btnArchive
        '
        Me.btnArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnArchive.Location = New System.Drawing.Point(466, 32)
        Me.btnArchive.Name = "btnArchive"
        Me.btnArchive.Size = New System.Drawing.Size(110, 21)
        Me.btnArchive.TabIndex = 6
        Me.btnArchive.Text = "Run"
        Me.btnArchive.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(469, 75)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(107, 21)
        Me.btnExit.TabIndex = 101
        Me.btnExit.Text = "FRMD_EXIT_160"
        '
        'frmDataBaseArchival
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(614, 503)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.grpBoxOptions)
        Me.Controls.Add(Me.Splitter1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataBaseArchival"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Cleanup"
        Me.TransparencyKey = System.Drawing.Color.Yellow
        CType(Me.pbxAl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.pbxBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxSL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxFH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxHist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxCR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxFDD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxET, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpBoxOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxOptions.ResumeLayout(False)
        Me.grpBoxOptions.PerformLayout()
        CType(Me.grpOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents chkHistoricalEvents As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommReports As System.Windows.Forms.CheckBox
    Friend WithEvents chkACCFlowDetailDataPoints As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlowHistories As System.Windows.Forms.CheckBox
    Friend WithEvents mbFlowHistories As System.Windows.Forms.Label
    Friend WithEvents mbHistEves As System.Windows.Forms.Label
    Friend WithEvents mbCommReport As System.Windows.Forms.Label
    Friend WithEvents mbFlowDetail As System.Windows.Forms.Label
    Friend WithEvents mbAlarms As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents mbETHistories As System.Windows.Forms.Label
    Friend WithEvents mbStationLog As System.Windows.Forms.Label
    Friend WithEvents chkETData As System.Windows.Forms.CheckBox
    Friend WithEvents chkStationLog As System.Windows.Forms.CheckBox
    Friend WithEvents lblBackup As System.Windows.Forms.Label
    Friend WithEvents pbxAl As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpBoxOptions As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents grpOptions As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkBackupFirst As System.Windows.Forms.CheckBox
    Friend WithEvents radAll As System.Windows.Forms.RadioButton
    Friend WithEvents radAge As System.Windows.Forms.RadioButton
    Friend WithEvents lblMonths As System.Windows.Forms.Label
    Friend WithEvents cboAge As System.Windows.Forms.ComboBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnArchive As System.Windows.Forms.Button
    Public WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents pbxET As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSL As System.Windows.Forms.PictureBox
    Friend WithEvents pbxFH As System.Windows.Forms.PictureBox
    Friend WithEvents pbxHist As System.Windows.Forms.PictureBox
    Friend WithEvents pbxCR As System.Windows.Forms.PictureBox
    Friend WithEvents pbxFDD As System.Windows.Forms.PictureBox
    Friend WithEvents pbxBackup As System.Windows.Forms.PictureBox

End Class
