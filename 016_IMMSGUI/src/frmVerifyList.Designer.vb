<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class frmVerifyList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblNumOfDays As System.Windows.Forms.Label
    Friend WithEvents dtStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerifyList))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvwVerifyItems = New System.Windows.Forms.TreeView
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblNumOfDays = New System.Windows.Forms.Label
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.udNumberdays = New System.Windows.Forms.NumericUpDown
        CType(Me.udNumberdays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = GenericCommManager.I18n.GetString("FRMV_SELECTI_1058")
        '
        'tvwVerifyItems
        '
        Me.tvwVerifyItems.CheckBoxes = True
        Me.tvwVerifyItems.Location = New System.Drawing.Point(8, 32)
        Me.tvwVerifyItems.Name = "tvwVerifyItems"
        Me.tvwVerifyItems.Size = New System.Drawing.Size(464, 200)
        Me.tvwVerifyItems.TabIndex = 1
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(8, 248)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(208, 16)
        Me.lblStart.TabIndex = 2
        Me.lblStart.Text = GenericCommManager.I18n.GetString("FRMV_VERIFIC_1059")
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNumOfDays
        '
        Me.lblNumOfDays.Location = New System.Drawing.Point(256, 248)
        Me.lblNumOfDays.Name = "lblNumOfDays"
        Me.lblNumOfDays.Size = New System.Drawing.Size(200, 16)
        Me.lblNumOfDays.TabIndex = 3
        Me.lblNumOfDays.Text = GenericCommManager.I18n.GetString("FRMV_NUMBERO_1060")
        Me.lblNumOfDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtStartTime
        '
        Me.dtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtStartTime.Location = New System.Drawing.Point(8, 280)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.ShowUpDown = True
        Me.dtStartTime.Size = New System.Drawing.Size(200, 20)
        Me.dtStartTime.TabIndex = 5
        Me.dtStartTime.Value = New Date(2007, 3, 21, 0, 0, 0, 0)
        '
        'dtStartDate
        '
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStartDate.Location = New System.Drawing.Point(8, 320)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtStartDate.TabIndex = 6
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(269, 364)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(96, 23)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(373, 364)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMV_CANCEL_1061")
        '
        'udNumberdays
        '
        Me.udNumberdays.Location = New System.Drawing.Point(256, 280)
        Me.udNumberdays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udNumberdays.Name = "udNumberdays"
        Me.udNumberdays.Size = New System.Drawing.Size(136, 20)
        Me.udNumberdays.TabIndex = 9
        Me.udNumberdays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmVerifyList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 398)
        Me.Controls.Add(Me.udNumberdays)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.dtStartDate)
        Me.Controls.Add(Me.dtStartTime)
        Me.Controls.Add(Me.lblNumOfDays)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.tvwVerifyItems)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmVerifyList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMV_VERIFY_1062")
        CType(Me.udNumberdays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwVerifyItems As System.Windows.Forms.TreeView
    Friend WithEvents udNumberdays As System.Windows.Forms.NumericUpDown
End Class
