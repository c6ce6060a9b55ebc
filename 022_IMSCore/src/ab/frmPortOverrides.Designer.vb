Imports IMSCore
Imports Infragistics.Win.Misc

Namespace Global.ab
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPortOverrides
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPortOverrides))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSiteNameVal = New System.Windows.Forms.Label()
        Me.lblSiteIDVal = New System.Windows.Forms.Label()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblSiteID = New System.Windows.Forms.Label()
        Me.lblSiteName = New System.Windows.Forms.Label()
        Me.cboPorts = New System.Windows.Forms.ComboBox()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblConnType = New System.Windows.Forms.Label()
        Me.radSerial = New System.Windows.Forms.RadioButton()
        Me.radTCPIP = New System.Windows.Forms.RadioButton()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(430, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.UltraGroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.UltraGroupBox2)
        Me.SplitContainer1.Size = New System.Drawing.Size(516, 170)
        Me.SplitContainer1.SplitterDistance = 123
        Me.SplitContainer1.TabIndex = 3
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Controls.Add(Me.radTCPIP)
        Me.UltraGroupBox1.Controls.Add(Me.radSerial)
        Me.UltraGroupBox1.Controls.Add(Me.lblConnType)
        Me.UltraGroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(516, 123)
        Me.UltraGroupBox1.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 214.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 131.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 153.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblSiteNameVal, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSiteIDVal, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPort, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSiteID, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSiteName, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboPorts, 2, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 58)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(504, 52)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblSiteNameVal
        '
        Me.lblSiteNameVal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSiteNameVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSiteNameVal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSiteNameVal.Location = New System.Drawing.Point(5, 28)
        Me.lblSiteNameVal.Name = "lblSiteNameVal"
        Me.lblSiteNameVal.Size = New System.Drawing.Size(208, 22)
        Me.lblSiteNameVal.TabIndex = 6
        Me.lblSiteNameVal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSiteIDVal
        '
        Me.lblSiteIDVal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSiteIDVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSiteIDVal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSiteIDVal.Location = New System.Drawing.Point(221, 30)
        Me.lblSiteIDVal.Name = "lblSiteIDVal"
        Me.lblSiteIDVal.Size = New System.Drawing.Size(125, 20)
        Me.lblSiteIDVal.TabIndex = 4
        Me.lblSiteIDVal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPort
        '
        Me.lblPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPort.Location = New System.Drawing.Point(354, 2)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(147, 20)
        Me.lblPort.TabIndex = 3
        Me.lblPort.Text = "Port"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSiteID
        '
        Me.lblSiteID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSiteID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteID.Location = New System.Drawing.Point(221, 2)
        Me.lblSiteID.Name = "lblSiteID"
        Me.lblSiteID.Size = New System.Drawing.Size(125, 20)
        Me.lblSiteID.TabIndex = 2
        Me.lblSiteID.Text = "Site ID"
        Me.lblSiteID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSiteName
        '
        Me.lblSiteName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSiteName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteName.Location = New System.Drawing.Point(5, 2)
        Me.lblSiteName.Name = "lblSiteName"
        Me.lblSiteName.Size = New System.Drawing.Size(208, 20)
        Me.lblSiteName.TabIndex = 1
        Me.lblSiteName.Text = "Site Name"
        Me.lblSiteName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboPorts
        '
        Me.cboPorts.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cboPorts.FormattingEnabled = True
        Me.cboPorts.Location = New System.Drawing.Point(354, 27)
        Me.cboPorts.Name = "cboPorts"
        Me.cboPorts.Size = New System.Drawing.Size(147, 21)
        Me.cboPorts.TabIndex = 7
        '
        'UltraGroupBox2
        '
        Me.UltraGroupBox2.Controls.Add(Me.btnCancel)
        Me.UltraGroupBox2.Controls.Add(Me.btnOK)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(516, 43)
        Me.UltraGroupBox2.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(356, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblConnType
        '
        Me.lblConnType.AutoSize = True
        Me.lblConnType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnType.Location = New System.Drawing.Point(26, 24)
        Me.lblConnType.Name = "lblConnType"
        Me.lblConnType.Size = New System.Drawing.Size(107, 13)
        Me.lblConnType.TabIndex = 1
        Me.lblConnType.Text = "Connection Type:"
        '
        'radSerial
        '
        Me.radSerial.AutoSize = True
        Me.radSerial.Location = New System.Drawing.Point(230, 22)
        Me.radSerial.Name = "radSerial"
        Me.radSerial.Size = New System.Drawing.Size(51, 17)
        Me.radSerial.TabIndex = 2
        Me.radSerial.TabStop = True
        Me.radSerial.Text = "Serial"
        Me.radSerial.UseVisualStyleBackColor = True
        '
        'radTCPIP
        '
        Me.radTCPIP.AutoSize = True
        Me.radTCPIP.Location = New System.Drawing.Point(363, 22)
        Me.radTCPIP.Name = "radTCPIP"
        Me.radTCPIP.Size = New System.Drawing.Size(56, 17)
        Me.radTCPIP.TabIndex = 3
        Me.radTCPIP.TabStop = True
        Me.radTCPIP.Text = "TCPIP"
        Me.radTCPIP.UseVisualStyleBackColor = True
        '
        'frmPortOverrides
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 170)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPortOverrides"
        Me.Text = "Port Override"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents lblSiteName As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSiteIDVal As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblSiteID As System.Windows.Forms.Label
    Friend WithEvents lblSiteNameVal As System.Windows.Forms.Label
    Friend WithEvents cboPorts As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents radTCPIP As System.Windows.Forms.RadioButton
    Friend WithEvents radSerial As System.Windows.Forms.RadioButton
    Friend WithEvents lblConnType As System.Windows.Forms.Label
End Class
End Namespace
