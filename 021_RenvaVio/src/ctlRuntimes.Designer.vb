Partial Class ctlRuntimes
#Region " Component Designer generated code "

    Private components As System.ComponentModel.IContainer

    Public WithEvents grdStationEvents As Infragistics.Win.UltraWinGrid.UltraGrid

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grdStationEvents = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.grdStationEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdStationEvents
        '
        UltraGridBand1.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFixed
        Me.grdStationEvents.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Appearance1.BackColor = System.Drawing.Color.Gainsboro
        Me.grdStationEvents.DisplayLayout.EmptyRowSettings.RowAppearance = Appearance1
        Me.grdStationEvents.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Me.grdStationEvents.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdStationEvents.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.grdStationEvents.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdStationEvents.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.XPThemed
        Me.grdStationEvents.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Me.grdStationEvents.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.grdStationEvents.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdStationEvents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStationEvents.Location = New System.Drawing.Point(0, 0)
        Me.grdStationEvents.Name = "grdStationEvents"
        Me.grdStationEvents.Size = New System.Drawing.Size(768, 432)
        Me.grdStationEvents.TabIndex = 25
        '
        'ctlRuntimes
        '
        Me.Controls.Add(Me.grdStationEvents)
        Me.Name = "ctlRuntimes"
        Me.Size = New System.Drawing.Size(768, 432)
        CType(Me.grdStationEvents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
