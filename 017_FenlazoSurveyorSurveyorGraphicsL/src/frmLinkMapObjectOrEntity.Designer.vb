Partial Class frmLinkMapObjectOrEntity
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents lstViewTargetObjects As System.Windows.Forms.ListView
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkMapObjectOrEntity))
        Me.lstViewTargetObjects = New System.Windows.Forms.ListView
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lstViewTargetObjects
        '
        Me.lstViewTargetObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstViewTargetObjects.Location = New System.Drawing.Point(12, 16)
        Me.lstViewTargetObjects.MultiSelect = False
        Me.lstViewTargetObjects.Name = "lstViewTargetObjects"
        Me.lstViewTargetObjects.Size = New System.Drawing.Size(333, 354)
        Me.lstViewTargetObjects.SmallImageList = Me.imgList
        Me.lstViewTargetObjects.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstViewTargetObjects.TabIndex = 2
        Me.lstViewTargetObjects.UseCompatibleStateImageBehavior = False
        Me.lstViewTargetObjects.View = System.Windows.Forms.View.SmallIcon
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(113, 389)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(112, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(233, 389)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "LocationGroup.ico")
        Me.imgList.Images.SetKeyName(1, "SubGroup.ico")
        Me.imgList.Images.SetKeyName(2, "Controller.ico")
        Me.imgList.Images.SetKeyName(3, "Station.ico")
        Me.imgList.Images.SetKeyName(4, "genericobject.ico")
        '
        'frmLinkMapObjectOrEntity
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(357, 424)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lstViewTargetObjects)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLinkMapObjectOrEntity"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Link Object"
        Me.ResumeLayout(False)

    End Sub
End Class
