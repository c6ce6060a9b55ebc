Partial Class ctlPropertyPane
    Inherits System.Windows.Forms.UserControl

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

    'Declaration
    Friend WithEvents panelTop As System.Windows.Forms.Panel

    Friend WithEvents Prop1 As System.Windows.Forms.Label
    Friend WithEvents Prop2 As System.Windows.Forms.Label
    Friend WithEvents Prop3 As System.Windows.Forms.Label
    Friend WithEvents panelMiddle As System.Windows.Forms.Panel
    Friend WithEvents Prop6 As System.Windows.Forms.Label
    Friend WithEvents Prop5 As System.Windows.Forms.Label
    Friend WithEvents Prop4 As System.Windows.Forms.Label
    Friend WithEvents panelBottom As System.Windows.Forms.Panel
    Friend WithEvents Prop9 As System.Windows.Forms.Label
    Friend WithEvents Prop8 As System.Windows.Forms.Label
    Friend WithEvents Prop7 As System.Windows.Forms.Label

    Friend WithEvents splVert2 As System.Windows.Forms.Splitter
    Friend WithEvents splVert1 As System.Windows.Forms.Splitter
    Friend WithEvents TopHorizontalSplitter As System.Windows.Forms.Splitter
    Friend WithEvents splVert4 As System.Windows.Forms.Splitter
    Friend WithEvents splVert3 As System.Windows.Forms.Splitter
    Friend WithEvents MiddleBottomSplitter As System.Windows.Forms.Splitter
    Friend WithEvents splVert6 As System.Windows.Forms.Splitter
    Friend WithEvents splVert5 As System.Windows.Forms.Splitter
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.panelTop = New System.Windows.Forms.Panel
        Me.Prop3 = New System.Windows.Forms.Label
        Me.splVert2 = New System.Windows.Forms.Splitter
        Me.Prop2 = New System.Windows.Forms.Label
        Me.splVert1 = New System.Windows.Forms.Splitter
        Me.Prop1 = New System.Windows.Forms.Label
        Me.TopHorizontalSplitter = New System.Windows.Forms.Splitter
        Me.panelMiddle = New System.Windows.Forms.Panel
        Me.Prop6 = New System.Windows.Forms.Label
        Me.splVert4 = New System.Windows.Forms.Splitter
        Me.Prop5 = New System.Windows.Forms.Label
        Me.splVert3 = New System.Windows.Forms.Splitter
        Me.Prop4 = New System.Windows.Forms.Label
        Me.MiddleBottomSplitter = New System.Windows.Forms.Splitter
        Me.panelBottom = New System.Windows.Forms.Panel
        Me.Prop9 = New System.Windows.Forms.Label
        Me.splVert6 = New System.Windows.Forms.Splitter
        Me.Prop8 = New System.Windows.Forms.Label
        Me.splVert5 = New System.Windows.Forms.Splitter
        Me.Prop7 = New System.Windows.Forms.Label
        Me.panelTop.SuspendLayout()
        Me.panelMiddle.SuspendLayout()
        Me.panelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.Prop3)
        Me.panelTop.Controls.Add(Me.splVert2)
        Me.panelTop.Controls.Add(Me.Prop2)
        Me.panelTop.Controls.Add(Me.splVert1)
        Me.panelTop.Controls.Add(Me.Prop1)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(448, 16)
        Me.panelTop.TabIndex = 0
        '
        'Prop3
        '
        Me.Prop3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Prop3.Location = New System.Drawing.Point(198, 0)
        Me.Prop3.Name = "Prop3"
        Me.Prop3.Size = New System.Drawing.Size(250, 16)
        Me.Prop3.TabIndex = 4
        '
        'splVert2
        '
        Me.splVert2.BackColor = System.Drawing.Color.Black
        Me.splVert2.Location = New System.Drawing.Point(195, 0)
        Me.splVert2.MinExtra = 10
        Me.splVert2.MinSize = 150
        Me.splVert2.Name = "splVert2"
        Me.splVert2.Size = New System.Drawing.Size(3, 16)
        Me.splVert2.TabIndex = 3
        Me.splVert2.TabStop = False
        '
        'Prop2
        '
        Me.Prop2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop2.Location = New System.Drawing.Point(99, 0)
        Me.Prop2.Name = "Prop2"
        Me.Prop2.Size = New System.Drawing.Size(96, 16)
        Me.Prop2.TabIndex = 2
        '
        'splVert1
        '
        Me.splVert1.BackColor = System.Drawing.Color.Black
        Me.splVert1.Location = New System.Drawing.Point(96, 0)
        Me.splVert1.MinExtra = 10
        Me.splVert1.Name = "splVert1"
        Me.splVert1.Size = New System.Drawing.Size(3, 16)
        Me.splVert1.TabIndex = 1
        Me.splVert1.TabStop = False
        '
        'Prop1
        '
        Me.Prop1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop1.Location = New System.Drawing.Point(0, 0)
        Me.Prop1.Name = "Prop1"
        Me.Prop1.Size = New System.Drawing.Size(96, 16)
        Me.Prop1.TabIndex = 0
        '
        'TopHorizontalSplitter
        '
        Me.TopHorizontalSplitter.BackColor = System.Drawing.Color.Black
        Me.TopHorizontalSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopHorizontalSplitter.Location = New System.Drawing.Point(0, 16)
        Me.TopHorizontalSplitter.MinExtra = 10
        Me.TopHorizontalSplitter.MinSize = 16
        Me.TopHorizontalSplitter.Name = "TopHorizontalSplitter"
        Me.TopHorizontalSplitter.Size = New System.Drawing.Size(448, 1)
        Me.TopHorizontalSplitter.TabIndex = 4
        Me.TopHorizontalSplitter.TabStop = False
        '
        'panelMiddle
        '
        Me.panelMiddle.Controls.Add(Me.Prop6)
        Me.panelMiddle.Controls.Add(Me.splVert4)
        Me.panelMiddle.Controls.Add(Me.Prop5)
        Me.panelMiddle.Controls.Add(Me.splVert3)
        Me.panelMiddle.Controls.Add(Me.Prop4)
        Me.panelMiddle.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelMiddle.Location = New System.Drawing.Point(0, 17)
        Me.panelMiddle.Name = "panelMiddle"
        Me.panelMiddle.Size = New System.Drawing.Size(448, 16)
        Me.panelMiddle.TabIndex = 5
        '
        'Prop6
        '
        Me.Prop6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Prop6.Location = New System.Drawing.Point(198, 0)
        Me.Prop6.Name = "Prop6"
        Me.Prop6.Size = New System.Drawing.Size(250, 16)
        Me.Prop6.TabIndex = 5
        '
        'splVert4
        '
        Me.splVert4.BackColor = System.Drawing.Color.Black
        Me.splVert4.Location = New System.Drawing.Point(195, 0)
        Me.splVert4.MinExtra = 10
        Me.splVert4.MinSize = 150
        Me.splVert4.Name = "splVert4"
        Me.splVert4.Size = New System.Drawing.Size(3, 16)
        Me.splVert4.TabIndex = 4
        Me.splVert4.TabStop = False
        '
        'Prop5
        '
        Me.Prop5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop5.Location = New System.Drawing.Point(99, 0)
        Me.Prop5.Name = "Prop5"
        Me.Prop5.Size = New System.Drawing.Size(96, 16)
        Me.Prop5.TabIndex = 3
        '
        'splVert3
        '
        Me.splVert3.BackColor = System.Drawing.Color.Black
        Me.splVert3.Location = New System.Drawing.Point(96, 0)
        Me.splVert3.Name = "splVert3"
        Me.splVert3.Size = New System.Drawing.Size(3, 16)
        Me.splVert3.TabIndex = 2
        Me.splVert3.TabStop = False
        '
        'Prop4
        '
        Me.Prop4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop4.Location = New System.Drawing.Point(0, 0)
        Me.Prop4.Name = "Prop4"
        Me.Prop4.Size = New System.Drawing.Size(96, 16)
        Me.Prop4.TabIndex = 1
        '
        'MiddleBottomSplitter
        '
        Me.MiddleBottomSplitter.BackColor = System.Drawing.Color.Black
        Me.MiddleBottomSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiddleBottomSplitter.Location = New System.Drawing.Point(0, 33)
        Me.MiddleBottomSplitter.MinExtra = 0
        Me.MiddleBottomSplitter.MinSize = 16
        Me.MiddleBottomSplitter.Name = "MiddleBottomSplitter"
        Me.MiddleBottomSplitter.Size = New System.Drawing.Size(448, 1)
        Me.MiddleBottomSplitter.TabIndex = 6
        Me.MiddleBottomSplitter.TabStop = False
        '
        'panelBottom
        '
        Me.panelBottom.Controls.Add(Me.Prop9)
        Me.panelBottom.Controls.Add(Me.splVert6)
        Me.panelBottom.Controls.Add(Me.Prop8)
        Me.panelBottom.Controls.Add(Me.splVert5)
        Me.panelBottom.Controls.Add(Me.Prop7)
        Me.panelBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelBottom.Location = New System.Drawing.Point(0, 34)
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Size = New System.Drawing.Size(448, 30)
        Me.panelBottom.TabIndex = 7
        '
        'Prop9
        '
        Me.Prop9.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Prop9.Location = New System.Drawing.Point(198, 0)
        Me.Prop9.Name = "Prop9"
        Me.Prop9.Size = New System.Drawing.Size(250, 30)
        Me.Prop9.TabIndex = 6
        '
        'splVert6
        '
        Me.splVert6.BackColor = System.Drawing.Color.Black
        Me.splVert6.Location = New System.Drawing.Point(195, 0)
        Me.splVert6.MinExtra = 10
        Me.splVert6.MinSize = 150
        Me.splVert6.Name = "splVert6"
        Me.splVert6.Size = New System.Drawing.Size(3, 30)
        Me.splVert6.TabIndex = 5
        Me.splVert6.TabStop = False
        '
        'Prop8
        '
        Me.Prop8.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop8.Location = New System.Drawing.Point(99, 0)
        Me.Prop8.Name = "Prop8"
        Me.Prop8.Size = New System.Drawing.Size(96, 30)
        Me.Prop8.TabIndex = 4
        '
        'splVert5
        '
        Me.splVert5.BackColor = System.Drawing.Color.Black
        Me.splVert5.Location = New System.Drawing.Point(96, 0)
        Me.splVert5.Name = "splVert5"
        Me.splVert5.Size = New System.Drawing.Size(3, 30)
        Me.splVert5.TabIndex = 3
        Me.splVert5.TabStop = False
        '
        'Prop7
        '
        Me.Prop7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Prop7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop7.Location = New System.Drawing.Point(0, 0)
        Me.Prop7.Name = "Prop7"
        Me.Prop7.Size = New System.Drawing.Size(96, 30)
        Me.Prop7.TabIndex = 2
        '
        'ctlPropertyPane
        '
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.MiddleBottomSplitter)
        Me.Controls.Add(Me.panelMiddle)
        Me.Controls.Add(Me.TopHorizontalSplitter)
        Me.Controls.Add(Me.panelTop)
        Me.Name = "ctlPropertyPane"
        Me.Size = New System.Drawing.Size(448, 64)
        Me.panelTop.ResumeLayout(False)
        Me.panelMiddle.ResumeLayout(False)
        Me.panelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
