Option Compare Text
Option Explicit On

Partial Public Class ctlPropertyPane3x2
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

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents Prop1 As System.Windows.Forms.Label
    Public WithEvents Prop2 As System.Windows.Forms.Label
    Public WithEvents Prop3 As System.Windows.Forms.Label
    Public WithEvents Prop4 As System.Windows.Forms.Label
    Public WithEvents Prop5 As System.Windows.Forms.Label
    Public WithEvents Prop6 As System.Windows.Forms.Label
    Public WithEvents Row1 As System.Windows.Forms.Panel
    Public WithEvents Row2 As System.Windows.Forms.Panel
    Public WithEvents spltVert2 As System.Windows.Forms.Splitter
    Public WithEvents spltVert1 As System.Windows.Forms.Splitter
    Friend WithEvents spltHor1 As System.Windows.Forms.Splitter
    Public WithEvents spltVert4 As System.Windows.Forms.Splitter
    Public WithEvents spltVert3 As System.Windows.Forms.Splitter
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Row1 = New System.Windows.Forms.Panel
        Me.Prop3 = New System.Windows.Forms.Label
        Me.spltVert2 = New System.Windows.Forms.Splitter
        Me.Prop2 = New System.Windows.Forms.Label
        Me.spltVert1 = New System.Windows.Forms.Splitter
        Me.Prop1 = New System.Windows.Forms.Label
        Me.spltHor1 = New System.Windows.Forms.Splitter
        Me.Row2 = New System.Windows.Forms.Panel
        Me.Prop6 = New System.Windows.Forms.Label
        Me.spltVert4 = New System.Windows.Forms.Splitter
        Me.Prop5 = New System.Windows.Forms.Label
        Me.spltVert3 = New System.Windows.Forms.Splitter
        Me.Prop4 = New System.Windows.Forms.Label
        Me.Row1.SuspendLayout()
        Me.Row2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Row1
        '
        Me.Row1.Controls.Add(Me.Prop3)
        Me.Row1.Controls.Add(Me.spltVert2)
        Me.Row1.Controls.Add(Me.Prop2)
        Me.Row1.Controls.Add(Me.spltVert1)
        Me.Row1.Controls.Add(Me.Prop1)
        Me.Row1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Row1.Location = New System.Drawing.Point(0, 0)
        Me.Row1.Name = "Row1"
        Me.Row1.Size = New System.Drawing.Size(680, 32)
        Me.Row1.TabIndex = 0
        '
        'Prop3
        '
        Me.Prop3.BackColor = System.Drawing.Color.White
        Me.Prop3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Prop3.Location = New System.Drawing.Point(459, 0)
        Me.Prop3.Name = "Prop3"
        Me.Prop3.Size = New System.Drawing.Size(221, 32)
        Me.Prop3.TabIndex = 4
        '
        'spltVert2
        '
        Me.spltVert2.Location = New System.Drawing.Point(456, 0)
        Me.spltVert2.Name = "spltVert2"
        Me.spltVert2.Size = New System.Drawing.Size(3, 32)
        Me.spltVert2.TabIndex = 3
        Me.spltVert2.TabStop = False
        '
        'Prop2
        '
        Me.Prop2.BackColor = System.Drawing.Color.White
        Me.Prop2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop2.Location = New System.Drawing.Point(155, 0)
        Me.Prop2.Name = "Prop2"
        Me.Prop2.Size = New System.Drawing.Size(301, 32)
        Me.Prop2.TabIndex = 2
        '
        'spltVert1
        '
        Me.spltVert1.Location = New System.Drawing.Point(152, 0)
        Me.spltVert1.Name = "spltVert1"
        Me.spltVert1.Size = New System.Drawing.Size(3, 32)
        Me.spltVert1.TabIndex = 1
        Me.spltVert1.TabStop = False
        '
        'Prop1
        '
        Me.Prop1.BackColor = System.Drawing.Color.White
        Me.Prop1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop1.Location = New System.Drawing.Point(0, 0)
        Me.Prop1.Name = "Prop1"
        Me.Prop1.Size = New System.Drawing.Size(152, 32)
        Me.Prop1.TabIndex = 0
        '
        'spltHor1
        '
        Me.spltHor1.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltHor1.Location = New System.Drawing.Point(0, 32)
        Me.spltHor1.Name = "spltHor1"
        Me.spltHor1.Size = New System.Drawing.Size(680, 3)
        Me.spltHor1.TabIndex = 1
        Me.spltHor1.TabStop = False
        '
        'Row2
        '
        Me.Row2.Controls.Add(Me.Prop6)
        Me.Row2.Controls.Add(Me.spltVert4)
        Me.Row2.Controls.Add(Me.Prop5)
        Me.Row2.Controls.Add(Me.spltVert3)
        Me.Row2.Controls.Add(Me.Prop4)
        Me.Row2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Row2.Location = New System.Drawing.Point(0, 35)
        Me.Row2.Name = "Row2"
        Me.Row2.Size = New System.Drawing.Size(680, 37)
        Me.Row2.TabIndex = 2
        '
        'Prop6
        '
        Me.Prop6.BackColor = System.Drawing.Color.White
        Me.Prop6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Prop6.Location = New System.Drawing.Point(459, 0)
        Me.Prop6.Name = "Prop6"
        Me.Prop6.Size = New System.Drawing.Size(221, 37)
        Me.Prop6.TabIndex = 5
        '
        'spltVert4
        '
        Me.spltVert4.Location = New System.Drawing.Point(456, 0)
        Me.spltVert4.Name = "spltVert4"
        Me.spltVert4.Size = New System.Drawing.Size(3, 37)
        Me.spltVert4.TabIndex = 4
        Me.spltVert4.TabStop = False
        '
        'Prop5
        '
        Me.Prop5.BackColor = System.Drawing.Color.White
        Me.Prop5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop5.Location = New System.Drawing.Point(155, 0)
        Me.Prop5.Name = "Prop5"
        Me.Prop5.Size = New System.Drawing.Size(301, 37)
        Me.Prop5.TabIndex = 3
        '
        'spltVert3
        '
        Me.spltVert3.Location = New System.Drawing.Point(152, 0)
        Me.spltVert3.Name = "spltVert3"
        Me.spltVert3.Size = New System.Drawing.Size(3, 37)
        Me.spltVert3.TabIndex = 2
        Me.spltVert3.TabStop = False
        '
        'Prop4
        '
        Me.Prop4.BackColor = System.Drawing.Color.White
        Me.Prop4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Prop4.Location = New System.Drawing.Point(0, 0)
        Me.Prop4.Name = "Prop4"
        Me.Prop4.Size = New System.Drawing.Size(152, 37)
        Me.Prop4.TabIndex = 1
        '
        'ctlPropertyPane3x2
        '
        Me.Controls.Add(Me.Row2)
        Me.Controls.Add(Me.spltHor1)
        Me.Controls.Add(Me.Row1)
        Me.Name = "ctlPropertyPane3x2"
        Me.Size = New System.Drawing.Size(680, 72)
        Me.Row1.ResumeLayout(False)
        Me.Row2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
