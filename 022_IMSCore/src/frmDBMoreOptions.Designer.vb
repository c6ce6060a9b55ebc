<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBMoreOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBMoreOptions))
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnDetach = New System.Windows.Forms.Button
        Me.tvwDBList = New System.Windows.Forms.TreeView
        Me.btnExit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(165, 220)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(154, 26)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = GenericCommManager.I18n.GetString("FRMD_DELETED_1910")
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnDetach
        '
        Me.btnDetach.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDetach.Location = New System.Drawing.Point(12, 220)
        Me.btnDetach.Name = "btnDetach"
        Me.btnDetach.Size = New System.Drawing.Size(149, 26)
        Me.btnDetach.TabIndex = 6
        Me.btnDetach.Text = GenericCommManager.I18n.GetString("FRMD_DETACHD_1911")
        Me.btnDetach.UseVisualStyleBackColor = True
        '
        'tvwDBList
        '
        Me.tvwDBList.HideSelection = False
        Me.tvwDBList.Location = New System.Drawing.Point(12, 12)
        Me.tvwDBList.Name = "tvwDBList"
        Me.tvwDBList.Size = New System.Drawing.Size(307, 201)
        Me.tvwDBList.TabIndex = 5
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(244, 252)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 27)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = GenericCommManager.I18n.GetString("TEST_EXIT_182")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmDBMoreOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 287)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnDetach)
        Me.Controls.Add(Me.tvwDBList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBMoreOptions"
        Me.Text = GenericCommManager.I18n.GetString("FRMD_DATABAS_1912")
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnDetach As System.Windows.Forms.Button
    Friend WithEvents tvwDBList As System.Windows.Forms.TreeView
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
