<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlCommEnabled
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlCommEnabled))
        Me.pnlCheck = New System.Windows.Forms.Panel
        Me.chkCommEnabled = New System.Windows.Forms.CheckBox
        Me.pnlCommEnabled = New System.Windows.Forms.Panel
        Me.lblCommEnablement = New System.Windows.Forms.Label
        Me.lblCommIcon = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlCheck.SuspendLayout()
        Me.pnlCommEnabled.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCheck
        '
        Me.pnlCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCheck.Controls.Add(Me.chkCommEnabled)
        Me.pnlCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCheck.Location = New System.Drawing.Point(0, 0)
        Me.pnlCheck.Name = "pnlCheck"
        Me.pnlCheck.Size = New System.Drawing.Size(32, 30)
        Me.pnlCheck.TabIndex = 11
        '
        'chkCommEnabled
        '
        Me.chkCommEnabled.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkCommEnabled.Checked = True
        Me.chkCommEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCommEnabled.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkCommEnabled.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkCommEnabled.Location = New System.Drawing.Point(0, 0)
        Me.chkCommEnabled.Name = "chkCommEnabled"
        Me.chkCommEnabled.Size = New System.Drawing.Size(30, 28)
        Me.chkCommEnabled.TabIndex = 2
        '
        'pnlCommEnabled
        '
        Me.pnlCommEnabled.Controls.Add(Me.lblCommEnablement)
        Me.pnlCommEnabled.Controls.Add(Me.lblCommIcon)
        Me.pnlCommEnabled.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCommEnabled.Location = New System.Drawing.Point(32, 0)
        Me.pnlCommEnabled.Name = "pnlCommEnabled"
        Me.pnlCommEnabled.Size = New System.Drawing.Size(208, 30)
        Me.pnlCommEnabled.TabIndex = 12
        '
        'lblCommEnablement
        '
        Me.lblCommEnablement.BackColor = System.Drawing.Color.Honeydew
        Me.lblCommEnablement.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCommEnablement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCommEnablement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommEnablement.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCommEnablement.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCommEnablement.Location = New System.Drawing.Point(27, 0)
        Me.lblCommEnablement.Name = "lblCommEnablement"
        Me.lblCommEnablement.Size = New System.Drawing.Size(181, 30)
        Me.lblCommEnablement.TabIndex = 5
        Me.lblCommEnablement.Text = "CTLC_COMMENA_1279error"
        Me.lblCommEnablement.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCommIcon
        '
        Me.lblCommIcon.BackColor = System.Drawing.SystemColors.Control
        Me.lblCommIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCommIcon.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCommIcon.ImageIndex = 0
        Me.lblCommIcon.ImageList = Me.ImageList1
        Me.lblCommIcon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCommIcon.Location = New System.Drawing.Point(0, 0)
        Me.lblCommIcon.Name = "lblCommIcon"
        Me.lblCommIcon.Size = New System.Drawing.Size(27, 30)
        Me.lblCommIcon.TabIndex = 4
        Me.lblCommIcon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "NA_icon.ico")
        '
        'ctlCommEnabled
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCommEnabled)
        Me.Controls.Add(Me.pnlCheck)
        Me.Name = "ctlCommEnabled"
        Me.Size = New System.Drawing.Size(240, 30)
        Me.pnlCheck.ResumeLayout(False)
        Me.pnlCommEnabled.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#Region "Component Level Local Vars (form level)"
    Friend WithEvents pnlCheck As System.Windows.Forms.Panel
    Friend WithEvents chkCommEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCommEnabled As System.Windows.Forms.Panel
    Friend WithEvents lblCommEnablement As System.Windows.Forms.Label
    Friend WithEvents lblCommIcon As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
#End Region

End Class
