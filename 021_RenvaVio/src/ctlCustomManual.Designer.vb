Option Strict Off
Option Explicit On

Partial Class ctlCustomManual
#Region "Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnEdit = New System.Windows.Forms.Button
        Me.lblEvents = New System.Windows.Forms.Label
        Me.lblRuntime = New System.Windows.Forms.Label
        Me.lblIndicator = New System.Windows.Forms.Label
        Me.btnSend = New System.Windows.Forms.Button
        Me.txtCM = New System.Windows.Forms.TextBox
        Me.lblManual = New System.Windows.Forms.Label
        Me.btnSendAndStart = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnRetrieve = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'btnEdit
        '
        Me.btnEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnEdit.Location = New System.Drawing.Point(1, 233)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(98, 42)
        Me.btnEdit.TabIndex = 16
        Me.btnEdit.Text = GenericCommManager.I18n.GetString("FRMC_EDIT_327")
        '
        'lblEvents
        '
        Me.lblEvents.BackColor = System.Drawing.Color.White
        Me.lblEvents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEvents.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblEvents.Location = New System.Drawing.Point(1, 191)
        Me.lblEvents.Name = "lblEvents"
        Me.lblEvents.Size = New System.Drawing.Size(98, 42)
        Me.lblEvents.TabIndex = 15
        Me.lblEvents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRuntime
        '
        Me.lblRuntime.BackColor = System.Drawing.Color.White
        Me.lblRuntime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRuntime.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRuntime.Location = New System.Drawing.Point(1, 149)
        Me.lblRuntime.Name = "lblRuntime"
        Me.lblRuntime.Size = New System.Drawing.Size(98, 42)
        Me.lblRuntime.TabIndex = 14
        Me.lblRuntime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblIndicator
        '
        Me.lblIndicator.BackColor = System.Drawing.Color.IndianRed
        Me.lblIndicator.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIndicator.Location = New System.Drawing.Point(1, 146)
        Me.lblIndicator.Name = "lblIndicator"
        Me.lblIndicator.Size = New System.Drawing.Size(98, 3)
        Me.lblIndicator.TabIndex = 13
        '
        'btnSend
        '
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSend.Location = New System.Drawing.Point(1, 75)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(98, 23)
        Me.btnSend.TabIndex = 12
        Me.btnSend.Text = GenericCommManager.I18n.GetString("CTLC_SEND_1352")
        '
        'txtCM
        '
        Me.txtCM.BackColor = System.Drawing.Color.White
        Me.txtCM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCM.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtCM.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCM.Location = New System.Drawing.Point(1, 31)
        Me.txtCM.Name = "txtCM"
        Me.txtCM.Size = New System.Drawing.Size(98, 21)
        Me.txtCM.TabIndex = 11
        Me.txtCM.Text = GenericCommManager.I18n.GetString("CTLC_CM1_1353")
        Me.txtCM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCM.WordWrap = False
        '
        'lblManual
        '
        Me.lblManual.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblManual.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblManual.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblManual.Location = New System.Drawing.Point(1, 1)
        Me.lblManual.Name = "lblManual"
        Me.lblManual.Size = New System.Drawing.Size(98, 30)
        Me.lblManual.TabIndex = 10
        Me.lblManual.Text = GenericCommManager.I18n.GetString("CTLC_MANUAL1_1354")
        Me.lblManual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSendAndStart
        '
        Me.btnSendAndStart.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSendAndStart.Location = New System.Drawing.Point(1, 98)
        Me.btnSendAndStart.Name = "btnSendAndStart"
        Me.btnSendAndStart.Size = New System.Drawing.Size(98, 24)
        Me.btnSendAndStart.TabIndex = 17
        Me.btnSendAndStart.Text = GenericCommManager.I18n.GetString("CTLC_SENDSTA_1355")
        '
        'btnStart
        '
        Me.btnStart.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnStart.Location = New System.Drawing.Point(1, 52)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(98, 23)
        Me.btnStart.TabIndex = 18
        Me.btnStart.Text = GenericCommManager.I18n.GetString("CTLC_START_1356")
        '
        'btnRetrieve
        '
        Me.btnRetrieve.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRetrieve.Location = New System.Drawing.Point(1, 122)
        Me.btnRetrieve.Name = "btnRetrieve"
        Me.btnRetrieve.Size = New System.Drawing.Size(98, 24)
        Me.btnRetrieve.TabIndex = 19
        Me.btnRetrieve.Text = GenericCommManager.I18n.GetString("FRMD_RETRIEV_159")
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ctlCustomManual
        '
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.lblEvents)
        Me.Controls.Add(Me.lblRuntime)
        Me.Controls.Add(Me.lblIndicator)
        Me.Controls.Add(Me.btnRetrieve)
        Me.Controls.Add(Me.btnSendAndStart)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.txtCM)
        Me.Controls.Add(Me.lblManual)
        Me.Name = "ctlCustomManual"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(100, 278)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents lblEvents As System.Windows.Forms.Label
    Friend WithEvents lblRuntime As System.Windows.Forms.Label
    Friend WithEvents lblIndicator As System.Windows.Forms.Label
    Friend WithEvents lblManual As System.Windows.Forms.Label
    Friend WithEvents txtCM As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnSendAndStart As System.Windows.Forms.Button
    Friend WithEvents btnRetrieve As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnStart As System.Windows.Forms.Button

#End Region

End Class
