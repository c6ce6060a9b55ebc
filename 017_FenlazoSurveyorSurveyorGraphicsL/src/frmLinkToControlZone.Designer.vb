Partial Class frmLinkToControlZone

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstViewLGs As System.Windows.Forms.ListView
    Friend WithEvents lstViewControllers As System.Windows.Forms.ListView
    Friend WithEvents lblLinkToObject As System.Windows.Forms.Label
    Friend WithEvents lstViewSubGroups As System.Windows.Forms.ListView
    Friend WithEvents lstViewStations As System.Windows.Forms.ListView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Station 01"}, 3, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkToControlZone))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblLinkToObject = New System.Windows.Forms.Label()
        Me.lstViewLGs = New System.Windows.Forms.ListView()
        Me.lstViewControllers = New System.Windows.Forms.ListView()
        Me.lstViewSubGroups = New System.Windows.Forms.ListView()
        Me.lstViewStations = New System.Windows.Forms.ListView()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(160, 296)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(248, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'lblLinkToObject
        '
        Me.lblLinkToObject.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblLinkToObject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLinkToObject.Location = New System.Drawing.Point(8, 8)
        Me.lblLinkToObject.Name = "lblLinkToObject"
        Me.lblLinkToObject.Size = New System.Drawing.Size(328, 16)
        Me.lblLinkToObject.TabIndex = 5
        '
        'lstViewLGs
        '
        Me.lstViewLGs.GridLines = True
        Me.lstViewLGs.LargeImageList = Me.imgList
        Me.lstViewLGs.Location = New System.Drawing.Point(8, 32)
        Me.lstViewLGs.MultiSelect = False
        Me.lstViewLGs.Name = "lstViewLGs"
        Me.lstViewLGs.Size = New System.Drawing.Size(328, 256)
        Me.lstViewLGs.SmallImageList = Me.imgList
        Me.lstViewLGs.TabIndex = 6
        Me.lstViewLGs.UseCompatibleStateImageBehavior = False
        Me.lstViewLGs.View = System.Windows.Forms.View.SmallIcon
        '
        'lstViewControllers
        '
        Me.lstViewControllers.GridLines = True
        Me.lstViewControllers.LargeImageList = Me.imgList
        Me.lstViewControllers.Location = New System.Drawing.Point(8, 32)
        Me.lstViewControllers.MultiSelect = False
        Me.lstViewControllers.Name = "lstViewControllers"
        Me.lstViewControllers.Size = New System.Drawing.Size(328, 256)
        Me.lstViewControllers.SmallImageList = Me.imgList
        Me.lstViewControllers.TabIndex = 6
        Me.lstViewControllers.UseCompatibleStateImageBehavior = False
        Me.lstViewControllers.View = System.Windows.Forms.View.SmallIcon
        Me.lstViewControllers.Visible = False
        '
        'lstViewSubGroups
        '
        Me.lstViewSubGroups.GridLines = True
        Me.lstViewSubGroups.LargeImageList = Me.imgList
        Me.lstViewSubGroups.Location = New System.Drawing.Point(8, 32)
        Me.lstViewSubGroups.MultiSelect = False
        Me.lstViewSubGroups.Name = "lstViewSubGroups"
        Me.lstViewSubGroups.Size = New System.Drawing.Size(328, 256)
        Me.lstViewSubGroups.SmallImageList = Me.imgList
        Me.lstViewSubGroups.TabIndex = 7
        Me.lstViewSubGroups.UseCompatibleStateImageBehavior = False
        Me.lstViewSubGroups.View = System.Windows.Forms.View.SmallIcon
        '
        'lstViewStations
        '
        Me.lstViewStations.GridLines = True
        Me.lstViewStations.HideSelection = False
        Me.lstViewStations.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.lstViewStations.LargeImageList = Me.imgList
        Me.lstViewStations.Location = New System.Drawing.Point(8, 32)
        Me.lstViewStations.MultiSelect = False
        Me.lstViewStations.Name = "lstViewStations"
        Me.lstViewStations.Size = New System.Drawing.Size(328, 256)
        Me.lstViewStations.SmallImageList = Me.imgList
        Me.lstViewStations.TabIndex = 8
        Me.lstViewStations.UseCompatibleStateImageBehavior = False
        Me.lstViewStations.View = System.Windows.Forms.View.SmallIcon
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "LocationGroup.ico")
        Me.imgList.Images.SetKeyName(1, "SubGroup.ico")
        Me.imgList.Images.SetKeyName(2, "Controller.ico")
        Me.imgList.Images.SetKeyName(3, "Station.ico")
        '
        'frmLinkToControlZone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 326)
        Me.Controls.Add(Me.lstViewStations)
        Me.Controls.Add(Me.lstViewSubGroups)
        Me.Controls.Add(Me.lstViewLGs)
        Me.Controls.Add(Me.lblLinkToObject)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lstViewControllers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLinkToControlZone"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Link Object"
        Me.ResumeLayout(False)

    End Sub

End Class
