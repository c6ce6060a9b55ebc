Option Compare Text
Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETSources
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETSources))
        Me.pnltop = New System.Windows.Forms.Panel
        Me.Splitter9 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.CtlUltraTreeView1 = New RenvaVio.ctlUltraTreeView
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnltop
        '
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(757, 22)
        Me.pnltop.TabIndex = 0
        '
        'Splitter9
        '
        Me.Splitter9.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter9.Enabled = False
        Me.Splitter9.Location = New System.Drawing.Point(0, 22)
        Me.Splitter9.Name = "Splitter9"
        Me.Splitter9.Size = New System.Drawing.Size(757, 5)
        Me.Splitter9.TabIndex = 33
        Me.Splitter9.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 484)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(757, 42)
        Me.pnlBottom.TabIndex = 34
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(650, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 30)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 479)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(757, 5)
        Me.Splitter1.TabIndex = 35
        Me.Splitter1.TabStop = False
        '
        'CtlUltraTreeView1
        '
        Me.CtlUltraTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlUltraTreeView1.Location = New System.Drawing.Point(0, 27)
        Me.CtlUltraTreeView1.Name = "CtlUltraTreeView1"
        Me.CtlUltraTreeView1.Size = New System.Drawing.Size(757, 452)
        Me.CtlUltraTreeView1.SystemObject = Nothing
        Me.CtlUltraTreeView1.TabIndex = 36
        '
        'frmETSources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 526)
        Me.Controls.Add(Me.CtlUltraTreeView1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.Splitter9)
        Me.Controls.Add(Me.pnltop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmETSources"
        Me.Text = GenericCommManager.I18n.GetString("CTLE_ETSOURC_1407")
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents Splitter9 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents CtlUltraTreeView1 As RenvaVio.ctlUltraTreeView

End Class
