<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlcustomManualRules
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CtlCustomManual1 As ctlCustomManual
    Friend WithEvents ctlGroupBox As UltraGroupBoxCustom
    Friend WithEvents pnlTop As UltraGroupBoxCustom
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlBottom As UltraGroupBoxCustom
    Friend WithEvents btnRetrieveAll As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents btnSendAll As System.Windows.Forms.Button
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents CtlCustomManual4 As ctlCustomManual
    Friend WithEvents CtlCustomManual3 As ctlCustomManual
    Friend WithEvents CtlCustomManual2 As ctlCustomManual
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
  
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ctlGroupBox = New RenvaVio.UltraGroupBoxCustom
        Me.pnlTop = New RenvaVio.UltraGroupBoxCustom
        Me.CtlCustomManual1 = New RenvaVio.ctlCustomManual
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSendAll = New System.Windows.Forms.Button
        Me.btnRetrieveAll = New System.Windows.Forms.Button
        Me.pnlBottom = New RenvaVio.UltraGroupBoxCustom
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.CtlCustomManual2 = New RenvaVio.ctlCustomManual
        Me.CtlCustomManual3 = New RenvaVio.ctlCustomManual
        Me.CtlCustomManual4 = New RenvaVio.ctlCustomManual
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.ctlGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Splitter2)
        Me.pnlTop.Controls.Add(Me.CtlCustomManual4)
        Me.pnlTop.Controls.Add(Me.CtlCustomManual3)
        Me.pnlTop.Controls.Add(Me.CtlCustomManual2)
        Me.pnlTop.Controls.Add(Me.CtlCustomManual1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(466, 277)
        Me.pnlTop.TabIndex = 4
        '
        'CtlCustomManual1
        '
        Me.CtlCustomManual1.Controller = Nothing
        Me.CtlCustomManual1.CustomManual = Nothing
        Me.CtlCustomManual1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlCustomManual1.Location = New System.Drawing.Point(0, 0)
        Me.CtlCustomManual1.Name = "CtlCustomManual1"
        Me.CtlCustomManual1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlCustomManual1.Size = New System.Drawing.Size(100, 277)
        Me.CtlCustomManual1.TabIndex = 0
        '
        'btnSendAll
        '
        Me.btnSendAll.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSendAll.Location = New System.Drawing.Point(242, 2)
        Me.btnSendAll.Name = "btnSendAll"
        Me.btnSendAll.Size = New System.Drawing.Size(158, 26)
        Me.btnSendAll.TabIndex = 2
        Me.btnSendAll.Text = GenericCommManager.I18n.GetString("CTLC_SENDALL_1361")
        Me.ToolTip1.SetToolTip(Me.btnSendAll, GenericCommManager.I18n.GetString("MDLD_SENDALL_404"))
        Me.btnSendAll.UseVisualStyleBackColor = True
        '
        'btnRetrieveAll
        '
        Me.btnRetrieveAll.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRetrieveAll.Enabled = False
        Me.btnRetrieveAll.Location = New System.Drawing.Point(2, 2)
        Me.btnRetrieveAll.Name = "btnRetrieveAll"
        Me.btnRetrieveAll.Size = New System.Drawing.Size(240, 26)
        Me.btnRetrieveAll.TabIndex = 1
        Me.btnRetrieveAll.UseVisualStyleBackColor = True
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.Splitter3)
        Me.pnlBottom.Controls.Add(Me.btnSendAll)
        Me.pnlBottom.Controls.Add(Me.btnRetrieveAll)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBottom.Location = New System.Drawing.Point(0, 277)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlBottom.Size = New System.Drawing.Size(466, 30)
        Me.pnlBottom.TabIndex = 8
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(400, 2)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 26)
        Me.Splitter3.TabIndex = 11
        Me.Splitter3.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 307)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(466, 5)
        Me.Splitter1.TabIndex = 9
        Me.Splitter1.TabStop = False
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 312)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(466, 5)
        Me.Splitter4.TabIndex = 10
        Me.Splitter4.TabStop = False
        '
        'CtlCustomManual2
        '
        Me.CtlCustomManual2.Controller = Nothing
        Me.CtlCustomManual2.CustomManual = Nothing
        Me.CtlCustomManual2.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlCustomManual2.Location = New System.Drawing.Point(100, 0)
        Me.CtlCustomManual2.Name = "CtlCustomManual2"
        Me.CtlCustomManual2.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlCustomManual2.Size = New System.Drawing.Size(100, 277)
        Me.CtlCustomManual2.TabIndex = 12
        '
        'CtlCustomManual3
        '
        Me.CtlCustomManual3.Controller = Nothing
        Me.CtlCustomManual3.CustomManual = Nothing
        Me.CtlCustomManual3.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlCustomManual3.Location = New System.Drawing.Point(200, 0)
        Me.CtlCustomManual3.Name = "CtlCustomManual3"
        Me.CtlCustomManual3.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlCustomManual3.Size = New System.Drawing.Size(100, 277)
        Me.CtlCustomManual3.TabIndex = 14
        '
        'CtlCustomManual4
        '
        Me.CtlCustomManual4.Controller = Nothing
        Me.CtlCustomManual4.CustomManual = Nothing
        Me.CtlCustomManual4.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlCustomManual4.Location = New System.Drawing.Point(300, 0)
        Me.CtlCustomManual4.Name = "CtlCustomManual4"
        Me.CtlCustomManual4.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlCustomManual4.Size = New System.Drawing.Size(100, 277)
        Me.CtlCustomManual4.TabIndex = 16
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(400, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 277)
        Me.Splitter2.TabIndex = 17
        Me.Splitter2.TabStop = False
        '
        'ctlGroupBox
        '
        Me.ctlGroupBox.Controls.Add(Me.Splitter4)
        Me.ctlGroupBox.Controls.Add(Me.Splitter1)
        Me.ctlGroupBox.Controls.Add(Me.pnlBottom)
        Me.ctlGroupBox.Controls.Add(Me.pnlTop)
        '
        'ctlcustomManualRules
        '
        Me.Controls.Add(Me.ctlGroupBox)
        Me.Name = "ctlcustomManualRules"
        Me.Size = New System.Drawing.Size(466, 403)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ctlGroupBox.ResumeLayout(False)
        Me.ctlGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
