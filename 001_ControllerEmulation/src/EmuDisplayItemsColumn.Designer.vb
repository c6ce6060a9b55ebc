Partial Class EmuDisplayItemsColumn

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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblET As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlAllRows As System.Windows.Forms.Panel
    Friend WithEvents lblBold As System.Windows.Forms.Label
    Public WithEvents pnlHeaderRow As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmuDisplayItemsColumn))
        Me.pnlHeaderRow = New System.Windows.Forms.Panel()
        Me.pnlAllRows = New System.Windows.Forms.Panel()
        Me.lblBold = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblET = New System.Windows.Forms.Label()
        Me.pnlHeaderRow.SuspendLayout()
        Me.pnlAllRows.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeaderRow
        '
        Me.pnlHeaderRow.BackColor = System.Drawing.Color.Silver
        Me.pnlHeaderRow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeaderRow.Controls.Add(Me.lblET)
        Me.pnlHeaderRow.Controls.Add(Me.PictureBox1)
        Me.pnlHeaderRow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlHeaderRow.Location = New System.Drawing.Point(0, 528)
        Me.pnlHeaderRow.Name = "pnlHeaderRow"
        Me.pnlHeaderRow.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlHeaderRow.Size = New System.Drawing.Size(88, 32)
        Me.pnlHeaderRow.TabIndex = 0
        '
        'pnlAllRows
        '
        Me.pnlAllRows.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAllRows.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlAllRows.Controls.Add(Me.lblBold)
        Me.pnlAllRows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllRows.Location = New System.Drawing.Point(0, 0)
        Me.pnlAllRows.Name = "pnlAllRows"
        Me.pnlAllRows.Size = New System.Drawing.Size(88, 528)
        Me.pnlAllRows.TabIndex = 1
        '
        'lblBold
        '
        Me.lblBold.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBold.Location = New System.Drawing.Point(56, 8)
        Me.lblBold.Name = "lblBold"
        Me.lblBold.Size = New System.Drawing.Size(24, 16)
        Me.lblBold.TabIndex = 0
        Me.lblBold.Text = "Label1"
        Me.lblBold.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 26)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Bands with this color are ET Programs")
        '
        'lblET
        '
        Me.lblET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblET.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblET.Location = New System.Drawing.Point(18, 2)
        Me.lblET.Name = "lblET"
        Me.lblET.Size = New System.Drawing.Size(66, 26)
        Me.lblET.TabIndex = 1
        Me.lblET.Text = "ET Program"
        Me.lblET.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblET, "Bands with this color are ET Programs")
        '
        'EmuDisplayItemsColumn
        '
        Me.Controls.Add(Me.pnlAllRows)
        Me.Controls.Add(Me.pnlHeaderRow)
        Me.Name = "EmuDisplayItemsColumn"
        Me.Size = New System.Drawing.Size(88, 560)
        Me.pnlHeaderRow.ResumeLayout(False)
        Me.pnlAllRows.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
