<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapLayersTbar
    Inherits System.Windows.Forms.UserControl


    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapLayersTbar))
        Me.btnLayerState = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAddLayer = New System.Windows.Forms.Button
        Me.btnDeleteLayer = New System.Windows.Forms.Button
        Me.btnRenameLayer = New System.Windows.Forms.Button
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.cboLayers = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlLayerCombo
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLayerState
        '
        Me.btnLayerState.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnLayerState.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SlateGray
        Me.btnLayerState.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnLayerState.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLayerState.ImageIndex = 0
        Me.btnLayerState.ImageList = Me.ImageList1
        Me.btnLayerState.Location = New System.Drawing.Point(206, 3)
        Me.btnLayerState.Name = "btnLayerState"
        Me.btnLayerState.Size = New System.Drawing.Size(28, 28)
        Me.btnLayerState.TabIndex = 7
        Me.btnLayerState.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "layerstate.ico")
        Me.ImageList1.Images.SetKeyName(1, "layerstateon.ico")
        Me.ImageList1.Images.SetKeyName(2, "layerstateoff.ico")
        Me.ImageList1.Images.SetKeyName(3, "layeradd.ico")
        Me.ImageList1.Images.SetKeyName(4, "layerdelete.ico")
        Me.ImageList1.Images.SetKeyName(5, "layerrename.ico")
        '
        'btnAddLayer
        '
        Me.btnAddLayer.Enabled = False
        Me.btnAddLayer.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnAddLayer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SlateGray
        Me.btnAddLayer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnAddLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddLayer.ImageIndex = 3
        Me.btnAddLayer.ImageList = Me.ImageList1
        Me.btnAddLayer.Location = New System.Drawing.Point(240, 3)
        Me.btnAddLayer.Name = "btnAddLayer"
        Me.btnAddLayer.Size = New System.Drawing.Size(28, 28)
        Me.btnAddLayer.TabIndex = 7
        Me.btnAddLayer.UseVisualStyleBackColor = True
        '
        'btnDeleteLayer
        '
        Me.btnDeleteLayer.Enabled = False
        Me.btnDeleteLayer.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnDeleteLayer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SlateGray
        Me.btnDeleteLayer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnDeleteLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteLayer.ImageIndex = 4
        Me.btnDeleteLayer.ImageList = Me.ImageList1
        Me.btnDeleteLayer.Location = New System.Drawing.Point(274, 3)
        Me.btnDeleteLayer.Name = "btnDeleteLayer"
        Me.btnDeleteLayer.Size = New System.Drawing.Size(28, 28)
        Me.btnDeleteLayer.TabIndex = 5
        Me.btnDeleteLayer.UseVisualStyleBackColor = True
        '
        'btnRenameLayer
        '
        Me.btnRenameLayer.Enabled = False
        Me.btnRenameLayer.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnRenameLayer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SlateGray
        Me.btnRenameLayer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnRenameLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRenameLayer.ImageIndex = 5
        Me.btnRenameLayer.ImageList = Me.ImageList1
        Me.btnRenameLayer.Location = New System.Drawing.Point(308, 3)
        Me.btnRenameLayer.Name = "btnRenameLayer"
        Me.btnRenameLayer.Size = New System.Drawing.Size(28, 28)
        Me.btnRenameLayer.TabIndex = 8
        Me.btnRenameLayer.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cboLayers)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnLayerState)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddLayer)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnDeleteLayer)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnRenameLayer)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(345, 36)
        Me.FlowLayoutPanel1.TabIndex = 8
        '
        'cboLayers
        '
        Me.cboLayers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLayers.ItemHeight = 22
        Me.cboLayers.Location = New System.Drawing.Point(3, 3)
        Me.cboLayers.MaxDropDownItems = 100
        Me.cboLayers.MaxLength = 250
        Me.cboLayers.Name = "cboLayers"
        Me.cboLayers.Size = New System.Drawing.Size(197, 28)
        Me.cboLayers.TabIndex = 108
        '
        'ctlMapLayersTbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "ctlMapLayersTbar"
        Me.Size = New System.Drawing.Size(345, 36)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnLayerState As System.Windows.Forms.Button
    Public WithEvents btnAddLayer As System.Windows.Forms.Button
    Public WithEvents btnDeleteLayer As System.Windows.Forms.Button
    Public WithEvents btnRenameLayer As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents cboLayers As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlLayerCombo

End Class
