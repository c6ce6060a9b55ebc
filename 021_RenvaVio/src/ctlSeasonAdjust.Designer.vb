Option Strict On
Option Explicit On

Partial Class ctlSeasonAdjust
    Inherits RenvaVio.ctlOffsetLabelControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents numPercent As System.Windows.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.numPercent = New System.Windows.Forms.NumericUpDown
        CType(Me.numPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.numPercent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.numPercent.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numPercent.Location = New System.Drawing.Point(0, 0)
        Me.numPercent.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.numPercent.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numPercent.Name = "numPercent"
        Me.numPercent.Size = New System.Drawing.Size(72, 20)
        Me.numPercent.TabIndex = 0
        Me.numPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numPercent.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ctlSeasonAdjust
        '
        Me.Name = "ctlSeasonAdjust"
        Me.Size = New System.Drawing.Size(136, 43)
        Me.TextDisplay = ""
        Me.TextHeader = GenericCommManager.I18n.GetString("CTLS_SEASONA_1660")
        CType(Me.numPercent, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
