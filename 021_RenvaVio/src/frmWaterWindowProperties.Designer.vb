<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWaterWindowProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkBoxEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblReferenceDate As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWaterWindowProperties))
        Me.grbStartDateAndTime = New System.Windows.Forms.GroupBox
        Me.timStartTime = New RenvaVio.ctlTimeControl
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.grbEndDateAndTime = New System.Windows.Forms.GroupBox
        Me.timEndTime = New RenvaVio.ctlTimeControl
        Me.grbRepeat = New System.Windows.Forms.GroupBox
        Me.cboRepeat = New System.Windows.Forms.ComboBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkBoxEnabled = New System.Windows.Forms.CheckBox
        Me.lblReferenceDate = New System.Windows.Forms.Label
        Me.grbStartDateAndTime.SuspendLayout()
        Me.grbEndDateAndTime.SuspendLayout()
        Me.grbRepeat.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbStartDateAndTime
        '
        Me.grbStartDateAndTime.Controls.Add(Me.timStartTime)
        resources.ApplyResources(Me.grbStartDateAndTime, "grbStartDateAndTime")
        Me.grbStartDateAndTime.Name = "grbStartDateAndTime"
        Me.grbStartDateAndTime.TabStop = False
        Me.grbStartDateAndTime.Text = GenericCommManager.I18n.GetString("FORM_STARTTI_62")
        '
        'timStartTime
        '
        resources.ApplyResources(Me.timStartTime, "timStartTime")
        Me.timStartTime.Name = "timStartTime"
        Me.timStartTime.Time = "12:00 AM"
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpStartDate, "dtpStartDate")
        Me.dtpStartDate.Name = "dtpStartDate"
        '
        'grbEndDateAndTime
        '
        Me.grbEndDateAndTime.Controls.Add(Me.timEndTime)
        resources.ApplyResources(Me.grbEndDateAndTime, "grbEndDateAndTime")
        Me.grbEndDateAndTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grbEndDateAndTime.Name = "grbEndDateAndTime"
        Me.grbEndDateAndTime.TabStop = False
        Me.grbEndDateAndTime.Text = GenericCommManager.I18n.GetString("FRMW_END_2045")
        '
        'timEndTime
        '
        resources.ApplyResources(Me.timEndTime, "timEndTime")
        Me.timEndTime.Name = "timEndTime"
        Me.timEndTime.Time = "12:00 AM"
        '
        'grbRepeat
        '
        Me.grbRepeat.Controls.Add(Me.cboRepeat)
        resources.ApplyResources(Me.grbRepeat, "grbRepeat")
        Me.grbRepeat.Name = "grbRepeat"
        Me.grbRepeat.TabStop = False
        Me.grbRepeat.Text = GenericCommManager.I18n.GetString("FRMD_REPEAT_1792")
        '
        'cboRepeat
        '
        resources.ApplyResources(Me.cboRepeat, "cboRepeat")
        Me.cboRepeat.Name = "cboRepeat"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.Name = "txtDescription"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'chkBoxEnabled
        '
        resources.ApplyResources(Me.chkBoxEnabled, "chkBoxEnabled")
        Me.chkBoxEnabled.Name = "chkBoxEnabled"
        Me.chkBoxEnabled.UseVisualStyleBackColor = True
        Me.chkBoxEnabled.Text = GenericCommManager.I18n.GetString("FRMW_ENABLED_2043")
        '
        'lblReferenceDate
        '
        resources.ApplyResources(Me.lblReferenceDate, "lblReferenceDate")
        Me.lblReferenceDate.Name = "lblReferenceDate"
        Me.lblReferenceDate.Text = GenericCommManager.I18n.GetString("FRMW_REFEREN_2044")
        '
        'frmWaterWindowProperties
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblReferenceDate)
        Me.Controls.Add(Me.chkBoxEnabled)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.grbRepeat)
        Me.Controls.Add(Me.grbEndDateAndTime)
        Me.Controls.Add(Me.grbStartDateAndTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWaterWindowProperties"
        Me.grbStartDateAndTime.ResumeLayout(False)
        Me.grbEndDateAndTime.ResumeLayout(False)
        Me.grbRepeat.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grbStartDateAndTime As System.Windows.Forms.GroupBox
    Friend WithEvents grbEndDateAndTime As System.Windows.Forms.GroupBox
    Friend WithEvents grbRepeat As System.Windows.Forms.GroupBox
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents timStartTime As ctlTimeControl
    Friend WithEvents timEndTime As ctlTimeControl
    Friend WithEvents cboRepeat As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
