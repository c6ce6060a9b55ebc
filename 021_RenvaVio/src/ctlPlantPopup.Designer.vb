<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPlantPopup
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
        Me.PlantPopupContainer = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.btnX = New System.Windows.Forms.Button
        Me.cboVariety = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboType = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblVariety = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        CType(Me.cboVariety, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnX
        '
        Me.btnX.BackColor = System.Drawing.Color.Salmon
        Me.btnX.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnX.Location = New System.Drawing.Point(189, 6)
        Me.btnX.Name = "btnX"
        Me.btnX.Size = New System.Drawing.Size(25, 22)
        Me.btnX.TabIndex = 10
        Me.btnX.Text = "X"
        Me.btnX.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnX.UseVisualStyleBackColor = False
        '
        'cboVariety
        '
        Me.cboVariety.Location = New System.Drawing.Point(-5, 68)
        Me.cboVariety.Name = "cboVariety"
        Me.cboVariety.Size = New System.Drawing.Size(220, 21)
        Me.cboVariety.TabIndex = 9
        Me.cboVariety.Text = GenericCommManager.I18n.GetString("CTLP_ULTRACO_2083")
        '
        'cboType
        '
        Me.cboType.Location = New System.Drawing.Point(-5, 29)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(220, 21)
        Me.cboType.TabIndex = 8
        Me.cboType.Text = GenericCommManager.I18n.GetString("CTLP_ULTRACO_2084")
        '
        'lblVariety
        '
        Me.lblVariety.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblVariety.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVariety.Location = New System.Drawing.Point(-5, 50)
        Me.lblVariety.Name = "lblVariety"
        Me.lblVariety.Size = New System.Drawing.Size(220, 21)
        Me.lblVariety.TabIndex = 7
        Me.lblVariety.Text = GenericCommManager.I18n.GetString("CTLP_VARIETY_1569")
        Me.lblVariety.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblType.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.Location = New System.Drawing.Point(-5, 6)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(220, 21)
        Me.lblType.TabIndex = 6
        Me.lblType.Text = GenericCommManager.I18n.GetString("CTLP_PLANTTY_1570")
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlPlantPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnX)
        Me.Controls.Add(Me.cboVariety)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lblVariety)
        Me.Controls.Add(Me.lblType)
        Me.Name = "ctlPlantPopup"
        Me.Size = New System.Drawing.Size(211, 88)
        CType(Me.cboVariety, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PlantPopupContainer As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents btnX As System.Windows.Forms.Button
    Friend WithEvents cboVariety As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblVariety As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label

End Class
