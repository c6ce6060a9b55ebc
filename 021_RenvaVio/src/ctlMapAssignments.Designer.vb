<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapAssignments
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
        Me.UltraComboEditorMaps = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.grdMapAssignments = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.UltraComboEditorMaps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdMapAssignments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraComboEditorMaps
        '
        Me.UltraComboEditorMaps.Location = New System.Drawing.Point(38, 148)
        Me.UltraComboEditorMaps.Name = "UltraComboEditorMaps"
        Me.UltraComboEditorMaps.Size = New System.Drawing.Size(144, 21)
        Me.UltraComboEditorMaps.TabIndex = 1
        Me.UltraComboEditorMaps.Text = "UltraComboEditorMaps"
        '
        'grdMapAssignments
        '
        Me.grdMapAssignments.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.grdMapAssignments.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Me.grdMapAssignments.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdMapAssignments.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdMapAssignments.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdMapAssignments.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.grdMapAssignments.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdMapAssignments.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdMapAssignments.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdMapAssignments.DisplayLayout.UseFixedHeaders = True
        Me.grdMapAssignments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMapAssignments.Location = New System.Drawing.Point(0, 0)
        Me.grdMapAssignments.Name = "grdMapAssignments"
        Me.grdMapAssignments.Size = New System.Drawing.Size(253, 401)
        Me.grdMapAssignments.TabIndex = 0
        Me.grdMapAssignments.Text = "Assignments"
        '
        'ctlMapAssignments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraComboEditorMaps)
        Me.Controls.Add(Me.grdMapAssignments)
        Me.Name = "ctlMapAssignments"
        Me.Size = New System.Drawing.Size(253, 401)
        CType(Me.UltraComboEditorMaps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdMapAssignments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraComboEditorMaps As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents grdMapAssignments As Infragistics.Win.UltraWinGrid.UltraGrid

End Class
