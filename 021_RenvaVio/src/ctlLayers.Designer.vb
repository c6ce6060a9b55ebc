<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlLayers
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.gridLayers = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.gridLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.Gainsboro
        Appearance1.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance1
        Me.UltraGroupBox1.Controls.Add(Me.gridLayers)
        Me.UltraGroupBox1.Controls.Add(Me.pnlButtons)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance3.BackColor = System.Drawing.Color.Gainsboro
        Appearance3.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance3.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.HeaderAppearance = Appearance3
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(247, 370)
        Me.UltraGroupBox1.TabIndex = 0
        Me.UltraGroupBox1.Text = "Layers"
        Me.UltraGroupBox1.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'gridLayers
        '
        Appearance4.BackColor = System.Drawing.Color.Gainsboro
        Appearance4.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance4.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Me.gridLayers.DisplayLayout.Appearance = Appearance4
        Me.gridLayers.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.gridLayers.DisplayLayout.InterBandSpacing = 10
        Appearance5.ForeColor = System.Drawing.Color.RoyalBlue
        Me.gridLayers.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Me.gridLayers.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.gridLayers.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridLayers.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridLayers.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.gridLayers.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
        Me.gridLayers.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridLayers.DisplayLayout.Override.BorderStyleRowSelector = Infragistics.Win.UIElementBorderStyle.None
        Appearance13.BackColor = System.Drawing.Color.Transparent
        Me.gridLayers.DisplayLayout.Override.CardAreaAppearance = Appearance13
        Appearance2.BackColor = System.Drawing.Color.LightSlateGray
        Appearance2.BackColor2 = System.Drawing.Color.Gainsboro
        Appearance2.BackGradientStyle = CType(11, Infragistics.Win.GradientStyle)
        Appearance2.FontData.Name = "Tahoma"
        Appearance2.FontData.SizeInPoints = 9.0!
        Appearance2.TextHAlignAsString = "Left"
        Appearance2.ThemedElementAlpha = CType(3, Infragistics.Win.Alpha)
        Me.gridLayers.DisplayLayout.Override.HeaderAppearance = Appearance2
        Appearance6.BackColor = System.Drawing.Color.Gainsboro
        Appearance6.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.gridLayers.DisplayLayout.Override.RowSelectorAppearance = Appearance6
        Me.gridLayers.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Me.gridLayers.DisplayLayout.Override.RowSelectorWidth = 20
        Me.gridLayers.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.gridLayers.DisplayLayout.Override.RowSpacingAfter = 1
        Me.gridLayers.DisplayLayout.Override.RowSpacingBefore = 3
        Appearance7.BackColor = System.Drawing.Color.LightSlateGray
        Appearance7.ForeColor = System.Drawing.Color.White
        Me.gridLayers.DisplayLayout.Override.SelectedRowAppearance = Appearance7
        Me.gridLayers.DisplayLayout.RowConnectorColor = System.Drawing.Color.Gray
        Me.gridLayers.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Dashed
        Me.gridLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridLayers.Location = New System.Drawing.Point(3, 16)
        Me.gridLayers.Name = "gridLayers"
        Me.gridLayers.Size = New System.Drawing.Size(241, 302)
        Me.gridLayers.TabIndex = 2
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlButtons.Controls.Add(Me.btnDelete)
        Me.pnlButtons.Controls.Add(Me.btnAdd)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 318)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(241, 49)
        Me.pnlButtons.TabIndex = 1
        '
        'btnDelete
        '
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Location = New System.Drawing.Point(74, 13)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(67, 25)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAdd.Location = New System.Drawing.Point(4, 13)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(67, 25)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'ctlLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Name = "ctlLayers"
        Me.Size = New System.Drawing.Size(247, 370)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.gridLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents gridLayers As Infragistics.Win.UltraWinGrid.UltraGrid

End Class
