Partial Class ctlACCStackOverlapMode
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblStackOverlapMode = New System.Windows.Forms.Label()
        Me.panStackOverlap = New System.Windows.Forms.Panel()
        Me.StackOverlapToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblStackOverlapMode
        '
        Me.lblStackOverlapMode.BackColor = System.Drawing.Color.White
        Me.lblStackOverlapMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStackOverlapMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStackOverlapMode.Location = New System.Drawing.Point(0, 0)
        Me.lblStackOverlapMode.Name = "lblStackOverlapMode"
        Me.lblStackOverlapMode.Size = New System.Drawing.Size(192, 20)
        Me.lblStackOverlapMode.TabIndex = 0
        Me.lblStackOverlapMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.StackOverlapToolTip.SetToolTip(Me.lblStackOverlapMode, GenericCommManager.I18n.GetString("CTLA_DOUBLEC_1239"))
        '
        'panStackOverlap
        '
        Me.panStackOverlap.BackColor = System.Drawing.Color.White
        Me.panStackOverlap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panStackOverlap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panStackOverlap.Location = New System.Drawing.Point(0, 20)
        Me.panStackOverlap.Name = "panStackOverlap"
        Me.panStackOverlap.Padding = New System.Windows.Forms.Padding(1)
        Me.panStackOverlap.Size = New System.Drawing.Size(192, 20)
        Me.panStackOverlap.TabIndex = 1
        '
        'StackOverlapToolTip
        '
        Me.StackOverlapToolTip.AutomaticDelay = 100
        Me.StackOverlapToolTip.AutoPopDelay = 5000
        Me.StackOverlapToolTip.InitialDelay = 100
        Me.StackOverlapToolTip.IsBalloon = True
        Me.StackOverlapToolTip.ReshowDelay = 20
        '
        'ctlACCStackOverlapMode
        '
        Me.Controls.Add(Me.panStackOverlap)
        Me.Controls.Add(Me.lblStackOverlapMode)
        Me.Name = "ctlACCStackOverlapMode"
        Me.Size = New System.Drawing.Size(192, 40)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblStackOverlapMode As System.Windows.Forms.Label
    Friend WithEvents panStackOverlap As System.Windows.Forms.Panel
    Friend WithEvents StackOverlapToolTip As System.Windows.Forms.ToolTip

End Class
