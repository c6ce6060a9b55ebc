Imports IMSCore
Namespace Global.ab
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpenDatabase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpenDatabase))
        Me.Splitter5 = New System.Windows.Forms.Splitter()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar()
        Me.SuspendLayout()
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 69)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(523, 5)
        Me.Splitter5.TabIndex = 39
        Me.Splitter5.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(523, 15)
        Me.pnlTop.TabIndex = 38
        '
        'pnlBottom
        '
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 74)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(523, 18)
        Me.pnlBottom.TabIndex = 37
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Location = New System.Drawing.Point(0, 26)
        Me.CtlProgressBar1.Message = ""
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0.0R
        Me.CtlProgressBar1.Size = New System.Drawing.Size(523, 37)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.BouncingFadeOut
        Me.CtlProgressBar1.TabIndex = 47
        '
        'frmOpenDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 92)
        Me.Controls.Add(Me.CtlProgressBar1)
        Me.Controls.Add(Me.Splitter5)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenDatabase"
        Me.Text = GenericCommManager.I18n.GetString("FRMO_OPENING_1944")
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
End Class
End Namespace
