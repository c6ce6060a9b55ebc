Partial Class ctlBTypeStations
    Inherits System.Windows.Forms.UserControl

    'Overrides dispose so that the component list is cleaned up.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Component Designer generated code"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    Friend WithEvents lblControllerStations As System.Windows.Forms.Label
    Friend WithEvents grdStations As Infragistics.Win.UltraWinGrid.UltraGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblControllerStations = New System.Windows.Forms.Label
        Me.grdStations = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.grdStations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblControllerStations
        '
        Me.lblControllerStations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblControllerStations.BackColor = System.Drawing.SystemColors.Control
        Me.lblControllerStations.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllerStations.Location = New System.Drawing.Point(8, 8)
        Me.lblControllerStations.Name = "lblControllerStations"
        Me.lblControllerStations.Size = New System.Drawing.Size(312, 23)
        Me.lblControllerStations.TabIndex = 1
        Me.lblControllerStations.Text = GenericCommManager.I18n.GetString("CTLS_CONTROL_1687")
        Me.lblControllerStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grdStations
        '
        Me.grdStations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStations.Location = New System.Drawing.Point(16, 40)
        Me.grdStations.Name = "grdStations"
        Me.grdStations.Size = New System.Drawing.Size(304, 152)
        Me.grdStations.TabIndex = 2
        Me.grdStations.Text = GenericCommManager.I18n.GetString("FRMS_ULTRAGR_2077")
        '
        'ctlBTypeStations
        '
        Me.BackColor = System.Drawing.Color.SeaShell
        Me.Controls.Add(Me.grdStations)
        Me.Controls.Add(Me.lblControllerStations)
        Me.Name = "ctlBTypeStations"
        Me.Size = New System.Drawing.Size(328, 200)
        CType(Me.grdStations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
