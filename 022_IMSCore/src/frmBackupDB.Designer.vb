<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackupDB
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
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlDatabase = New System.Windows.Forms.Panel
        Me.pnlRecord = New System.Windows.Forms.Panel
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar
        Me.pnlBottom.SuspendLayout()
        Me.pnlDatabase.SuspendLayout()
        Me.pnlRecord.SuspendLayout()
        Me.SuspendLayout()
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 10)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(371, 5)
        Me.Splitter5.TabIndex = 26
        Me.Splitter5.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 15)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(371, 46)
        Me.pnlBottom.TabIndex = 25
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(280, 9)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "FRMA_CANCEL_149error"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlDatabase
        '
        Me.pnlDatabase.Controls.Add(Me.pnlRecord)
        Me.pnlDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDatabase.Location = New System.Drawing.Point(0, 0)
        Me.pnlDatabase.Name = "pnlDatabase"
        Me.pnlDatabase.Padding = New System.Windows.Forms.Padding(6)
        Me.pnlDatabase.Size = New System.Drawing.Size(371, 79)
        Me.pnlDatabase.TabIndex = 28
        '
        'pnlRecord
        '
        Me.pnlRecord.Controls.Add(Me.CtlProgressBar1)
        Me.pnlRecord.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRecord.Location = New System.Drawing.Point(6, 6)
        Me.pnlRecord.Name = "pnlRecord"
        Me.pnlRecord.Size = New System.Drawing.Size(359, 67)
        Me.pnlRecord.TabIndex = 3
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlProgressBar1.BandWidthPercentage = CType(0.25, Single)
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Location = New System.Drawing.Point(6, 12)
        Me.CtlProgressBar1.Message = "FRMB_BACKING_1906error"
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0.0R
        Me.CtlProgressBar1.Size = New System.Drawing.Size(347, 33)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.Rectangle
        Me.CtlProgressBar1.TabIndex = 4
        '
        'frmBackupDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 61)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlDatabase)
        Me.Controls.Add(Me.Splitter5)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "frmBackupDB"
        Me.Text = "FRMB_CREATEB_1907error"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlDatabase.ResumeLayout(False)
        Me.pnlRecord.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlDatabase As System.Windows.Forms.Panel
    Friend WithEvents pnlRecord As System.Windows.Forms.Panel
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
End Class
