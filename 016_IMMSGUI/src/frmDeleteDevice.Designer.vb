<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteDevice
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents radController As System.Windows.Forms.RadioButton
  Friend WithEvents radStation As System.Windows.Forms.RadioButton
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeleteDevice))
    Me.Label1 = New System.Windows.Forms.Label
    Me.radController = New System.Windows.Forms.RadioButton
    Me.radStation = New System.Windows.Forms.RadioButton
    Me.btnOK = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(22, 19)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(177, 18)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = GenericCommManager.I18n.GetString("FRMD_SELECTD_879")
    '
    'radController
    '
    Me.radController.Checked = True
    Me.radController.Location = New System.Drawing.Point(25, 49)
    Me.radController.Name = "radController"
    Me.radController.Size = New System.Drawing.Size(361, 24)
    Me.radController.TabIndex = 1
    Me.radController.TabStop = True
    Me.radController.Text = GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
    '
    'radStation
    '
    Me.radStation.Location = New System.Drawing.Point(25, 79)
    Me.radStation.Name = "radStation"
    Me.radStation.Size = New System.Drawing.Size(361, 24)
    Me.radStation.TabIndex = 2
    Me.radStation.Text = GenericCommManager.I18n.GetString("FRMA_STATION_871")
    '
    'btnOK
    '
    Me.btnOK.Location = New System.Drawing.Point(202, 20)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(88, 23)
    Me.btnOK.TabIndex = 3
    Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
    '
    'btnCancel
    '
    Me.btnCancel.Location = New System.Drawing.Point(291, 20)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(95, 23)
    Me.btnCancel.TabIndex = 4
    Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.Splitter1)
    Me.Panel1.Controls.Add(Me.btnOK)
    Me.Panel1.Controls.Add(Me.btnCancel)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 126)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(398, 59)
    Me.Panel1.TabIndex = 5
    '
    'Splitter1
    '
    Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
    Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Splitter1.Enabled = False
    Me.Splitter1.Location = New System.Drawing.Point(0, 0)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(398, 5)
    Me.Splitter1.TabIndex = 5
    Me.Splitter1.TabStop = False
    '
    'frmDeleteDevice
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(398, 185)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.radStation)
    Me.Controls.Add(Me.radController)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmDeleteDevice"
    Me.Text = GenericCommManager.I18n.GetString("FRMD_DELETED_880")
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
