Partial Class ctlLeftTreeview
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlLeftTreeview))
        Me.tvwMain = New System.Windows.Forms.TreeView()
        Me.imlLeftTree = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tvwMain
        '
        resources.ApplyResources(Me.tvwMain, "tvwMain")
        Me.tvwMain.HideSelection = False
        Me.tvwMain.ImageList = Me.imlLeftTree
        Me.tvwMain.ItemHeight = 16
        Me.tvwMain.Name = "tvwMain"
        Me.tvwMain.ShowLines = False
        '
        'imlLeftTree
        '
        Me.imlLeftTree.ImageStream = CType(resources.GetObject("imlLeftTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLeftTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLeftTree.Images.SetKeyName(0, "")
        Me.imlLeftTree.Images.SetKeyName(1, "")
        Me.imlLeftTree.Images.SetKeyName(2, "")
        Me.imlLeftTree.Images.SetKeyName(3, "")
        Me.imlLeftTree.Images.SetKeyName(4, "")
        Me.imlLeftTree.Images.SetKeyName(5, "")
        Me.imlLeftTree.Images.SetKeyName(6, "")
        '
        'ctlLeftTreeview
        '
        Me.Controls.Add(Me.tvwMain)
        Me.Name = "ctlLeftTreeview"
        resources.ApplyResources(Me, "$this")
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents tvwMain As System.Windows.Forms.TreeView
    Friend WithEvents imlLeftTree As System.Windows.Forms.ImageList

End Class
