Partial Public Class ctlSystemTreeView
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'ctlSystemTreeView overrides dispose to clean up the component list.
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

    Public WithEvents tvwMain As System.Windows.Forms.TreeView
    Friend WithEvents imlTreecons As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlSystemTreeView))
        Me.tvwMain = New System.Windows.Forms.TreeView
        Me.imlTreecons = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tvwMain
        '
        Me.tvwMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwMain.HideSelection = False
        Me.tvwMain.ImageList = Me.imlTreecons
        Me.tvwMain.Indent = 19
        Me.tvwMain.ItemHeight = 16
        Me.tvwMain.Location = New System.Drawing.Point(0, 0)
        Me.tvwMain.Name = "tvwMain"
        Me.tvwMain.ShowLines = False
        Me.tvwMain.Size = New System.Drawing.Size(150, 432)
        Me.tvwMain.TabIndex = 1
        '
        'imlTreecons
        '
        Me.imlTreecons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlTreecons.ImageStream = CType(resources.GetObject("imlTreecons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTreecons.TransparentColor = System.Drawing.Color.Transparent
        '
        'ctlSystemTreeView
        '
        Me.Controls.Add(Me.tvwMain)
        Me.Name = "ctlSystemTreeView"
        Me.Size = New System.Drawing.Size(150, 432)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
