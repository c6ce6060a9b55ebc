<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartTimes
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: This procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartTimes))
        Me.grdStartTimes = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.llblProgramStartTimes = New System.Windows.Forms.Label
        CType(Me.grdStartTimes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdStartTimes
        '
        Me.grdStartTimes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStartTimes.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.grdStartTimes.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdStartTimes.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.grdStartTimes.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdStartTimes.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdStartTimes.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdStartTimes.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdStartTimes.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdStartTimes.Location = New System.Drawing.Point(4, 40)
        Me.grdStartTimes.Name = "grdStartTimes"
        Me.grdStartTimes.Size = New System.Drawing.Size(315, 248)
        Me.grdStartTimes.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(240, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.llblProgramStartTimes)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(322, 32)
        Me.Panel1.TabIndex = 20
        '
        'llblProgramStartTimes
        '
        Me.llblProgramStartTimes.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.llblProgramStartTimes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.llblProgramStartTimes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.llblProgramStartTimes.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llblProgramStartTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.llblProgramStartTimes.Location = New System.Drawing.Point(0, 12)
        Me.llblProgramStartTimes.Name = "llblProgramStartTimes"
        Me.llblProgramStartTimes.Size = New System.Drawing.Size(322, 20)
        Me.llblProgramStartTimes.TabIndex = 20
        Me.llblProgramStartTimes.Text = GenericCommManager.I18n.GetString("FRMS_PROGRAM_1876")
        '
        'frmStartTimes
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 327)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grdStartTimes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStartTimes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMS_SETSTAR_1877")
        CType(Me.grdStartTimes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

    Friend WithEvents grdStartTimes As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents llblProgramStartTimes As System.Windows.Forms.Label
End Class
