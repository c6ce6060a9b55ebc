Partial Public Class frmCommResults
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnPrint As System.Windows.Forms.Button
	Friend WithEvents lblDescription As System.Windows.Forms.Label
	Friend WithEvents chTime As System.Windows.Forms.ColumnHeader
	Friend WithEvents chMessage As System.Windows.Forms.ColumnHeader
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents lvwInformation As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCommResults))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lvwInformation = New System.Windows.Forms.ListView()
        Me.chTime = New System.Windows.Forms.ColumnHeader()
        Me.chMessage = New System.Windows.Forms.ColumnHeader()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.Location = New System.Drawing.Point(236, 288)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnPrint.Location = New System.Drawing.Point(324, 288)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 23)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = I18n.GetString("CTLL_PRINT_264")
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(16, 8)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(504, 16)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Label1"
        '
        'lvwInformation
        '
        Me.lvwInformation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwInformation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTime, Me.chMessage})
        Me.lvwInformation.FullRowSelect = True
        Me.lvwInformation.GridLines = True
        Me.lvwInformation.Location = New System.Drawing.Point(8, 32)
        Me.lvwInformation.Name = "lvwInformation"
        Me.lvwInformation.Size = New System.Drawing.Size(626, 242)
        Me.lvwInformation.TabIndex = 4
        Me.lvwInformation.View = System.Windows.Forms.View.Details
        '
        'chTime
        '
        Me.chTime.Text = I18n.GetString("CTLL_TIME_262")
        Me.chTime.Width = 70
        '
        'chMessage
        '
        Me.chMessage.Text = I18n.GetString("CTLL_MESSAGE_270")
        Me.chMessage.Width = 364
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmCommResults
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 319)
        Me.Controls.Add(Me.lvwInformation)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnPrint)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommResults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = I18n.GetString("FRMC_EVENTIN_310")
        Me.ResumeLayout(False)

    End Sub

End Class
