<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlOffsetLabelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents pnlFillPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents lblText As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlFillPanel = New System.Windows.Forms.Panel()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.lblText = New System.Windows.Forms.Label()
        Me.pnlFillPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Font = New System.Drawing.Font(CType(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), String), 8.25!, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(136, 23)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "<header>"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFillPanel
        '
        Me.pnlFillPanel.Controls.Add(Me.lblText)
        Me.pnlFillPanel.Controls.Add(Me.pnlControl)
        Me.pnlFillPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFillPanel.Location = New System.Drawing.Point(0, 23)
        Me.pnlFillPanel.Name = "pnlFillPanel"
        Me.pnlFillPanel.Size = New System.Drawing.Size(136, 25)
        Me.pnlFillPanel.TabIndex = 1
        '
        'pnlControl
        '
        Me.pnlControl.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlControl.Location = New System.Drawing.Point(64, 0)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(72, 25)
        Me.pnlControl.TabIndex = 0
        '
        'lblText
        '
        Me.lblText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblText.Location = New System.Drawing.Point(0, 0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(64, 25)
        Me.lblText.TabIndex = 1
        Me.lblText.Text = "<text>"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlOffsetLabelControl
        '
        Me.Controls.Add(Me.pnlFillPanel)
        Me.Controls.Add(Me.lblHeader)
        Me.Name = "ctlOffsetLabelControl"
        Me.Size = New System.Drawing.Size(136, 48)
        Me.pnlFillPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
