Partial Class ctlStartTimeEntry
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtHour As System.Windows.Forms.TextBox
    Friend WithEvents txtColon As System.Windows.Forms.TextBox
    Friend WithEvents txtMinute As System.Windows.Forms.TextBox
    Friend WithEvents txtAMPM As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlStartTimeEntry))
        Me.txtHour = New System.Windows.Forms.TextBox()
        Me.txtColon = New System.Windows.Forms.TextBox()
        Me.txtMinute = New System.Windows.Forms.TextBox()
        Me.txtAMPM = New System.Windows.Forms.TextBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.imgLstOnOff = New System.Windows.Forms.ImageList(Me.components)
        Me.lblOnOff = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHour
        '
        Me.txtHour.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtHour.BackColor = System.Drawing.Color.White
        Me.txtHour.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHour.Location = New System.Drawing.Point(14, 2)
        Me.txtHour.Name = "txtHour"
        Me.txtHour.Size = New System.Drawing.Size(14, 13)
        Me.txtHour.TabIndex = 8
        Me.txtHour.Text = "12"
        '
        'txtColon
        '
        Me.txtColon.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtColon.BackColor = System.Drawing.Color.White
        Me.txtColon.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtColon.Location = New System.Drawing.Point(27, 2)
        Me.txtColon.Name = "txtColon"
        Me.txtColon.Size = New System.Drawing.Size(5, 13)
        Me.txtColon.TabIndex = 9
        Me.txtColon.Text = ""
        Me.txtColon.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMinute
        '
        Me.txtMinute.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtMinute.BackColor = System.Drawing.Color.White
        Me.txtMinute.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMinute.Location = New System.Drawing.Point(31, 2)
        Me.txtMinute.Name = "txtMinute"
        Me.txtMinute.Size = New System.Drawing.Size(14, 13)
        Me.txtMinute.TabIndex = 10
        Me.txtMinute.Text = "00"
        Me.txtMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtAMPM
        '
        Me.txtAMPM.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtAMPM.BackColor = System.Drawing.Color.White
        Me.txtAMPM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAMPM.Location = New System.Drawing.Point(46, 2)
        Me.txtAMPM.Name = "txtAMPM"
        Me.txtAMPM.Size = New System.Drawing.Size(19, 13)
        Me.txtAMPM.TabIndex = 11
        Me.txtAMPM.Text = GenericCommManager.I18n.FormatAMPMValue("AM")
        '
        'lblTime
        '
        Me.lblTime.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTime.BackColor = System.Drawing.Color.White
        Me.lblTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTime.Location = New System.Drawing.Point(1, 1)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(86, 14)
        Me.lblTime.TabIndex = 12
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imgLstOnOff
        '
        Me.imgLstOnOff.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imgLstOnOff.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgLstOnOff.ImageStream = CType(resources.GetObject("imgLstOnOff.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLstOnOff.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblOnOff
        '
        Me.lblOnOff.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblOnOff.CausesValidation = False
        Me.lblOnOff.ImageIndex = 0
        Me.lblOnOff.ImageList = Me.imgLstOnOff
        Me.lblOnOff.Location = New System.Drawing.Point(73, 1)
        Me.lblOnOff.Name = "lblOnOff"
        Me.lblOnOff.Size = New System.Drawing.Size(14, 13)
        Me.lblOnOff.TabIndex = 13
        Me.lblOnOff.Visible = False
        '
        'ctlStartTimeEntry
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.txtAMPM)
        Me.Controls.Add(Me.txtMinute)
        Me.Controls.Add(Me.txtColon)
        Me.Controls.Add(Me.txtHour)
        Me.Controls.Add(Me.lblOnOff)
        Me.Name = "ctlStartTimeEntry"
        Me.Size = New System.Drawing.Size(88, 16)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imgLstOnOff As System.Windows.Forms.ImageList
    Friend WithEvents lblOnOff As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label

End Class
