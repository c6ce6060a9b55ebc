Option Explicit On 
Option Strict On

Imports System.Resources
Imports System.ComponentModel

Partial Class ctlImageListWrapper
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imgList1 As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel. _
          Container()
        Dim resources As ResourceManager = New _
            ResourceManager(GetType(ctlImageListWrapper))
        Me.imgList1 = New System.Windows.Forms. _
          ImageList(Me.components)
        '
        'imgList1
        '
        Me.imgList1.ColorDepth = System.Windows. _
            Forms.ColorDepth.Depth24Bit
        Me.imgList1.ImageSize = New System.Drawing. _
            Size(16, 16)
        Me.imgList1.ImageStream = CType _
            (resources.GetObject("imgList1.ImageStream"), _
            System.Windows.Forms.ImageListStreamer)
        Me.imgList1.TransparentColor = System.Drawing. _
            Color.Transparent
        '
        'ctlImageListWrapper
        '
        Me.Name = "ctlImageListWrapper"
        Me.Size = New System.Drawing.Size(176, 104)

    End Sub
End Class
