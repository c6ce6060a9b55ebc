Partial Class frmNoteInput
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
    Friend WithEvents lblNoteDescription As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents lblNoteRecurrence As System.Windows.Forms.Label
    Friend WithEvents radNoteOnetime As System.Windows.Forms.RadioButton
    Friend WithEvents radNoteWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents radNoteMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents radNoteYearly As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlNewButtons As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblNoteDescription = New System.Windows.Forms.Label
        Me.txtNote = New System.Windows.Forms.TextBox
        Me.lblNoteRecurrence = New System.Windows.Forms.Label
        Me.radNoteOnetime = New System.Windows.Forms.RadioButton
        Me.radNoteWeekly = New System.Windows.Forms.RadioButton
        Me.radNoteMonthly = New System.Windows.Forms.RadioButton
        Me.radNoteYearly = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlNewButtons = New System.Windows.Forms.Panel
        Me.pnlNewButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNoteDescription
        '
        Me.lblNoteDescription.Location = New System.Drawing.Point(32, 8)
        Me.lblNoteDescription.Name = "lblNoteDescription"
        Me.lblNoteDescription.Size = New System.Drawing.Size(320, 16)
        Me.lblNoteDescription.TabIndex = 0
        Me.lblNoteDescription.Text = GenericCommManager.I18n.GetString("FRMN_INPUTNO_1869")
        '
        'txtNote
        '
        Me.txtNote.Location = New System.Drawing.Point(32, 32)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(328, 72)
        Me.txtNote.TabIndex = 1
        Me.txtNote.Text = GenericCommManager.I18n.GetString("FRMN_HEREGOE_1870")
        '
        'lblNoteRecurrence
        '
        Me.lblNoteRecurrence.Location = New System.Drawing.Point(32, 109)
        Me.lblNoteRecurrence.Name = "lblNoteRecurrence"
        Me.lblNoteRecurrence.Size = New System.Drawing.Size(320, 16)
        Me.lblNoteRecurrence.TabIndex = 2
        Me.lblNoteRecurrence.Text = GenericCommManager.I18n.GetString("FRMN_RECURRE_1871")
        '
        'radNoteOnetime
        '
        Me.radNoteOnetime.Location = New System.Drawing.Point(32, 133)
        Me.radNoteOnetime.Name = "radNoteOnetime"
        Me.radNoteOnetime.Size = New System.Drawing.Size(70, 24)
        Me.radNoteOnetime.TabIndex = 3
        Me.radNoteOnetime.Text = GenericCommManager.I18n.GetString("FRMN_ONETIME_1872")
        '
        'radNoteWeekly
        '
        Me.radNoteWeekly.Location = New System.Drawing.Point(123, 133)
        Me.radNoteWeekly.Name = "radNoteWeekly"
        Me.radNoteWeekly.Size = New System.Drawing.Size(70, 24)
        Me.radNoteWeekly.TabIndex = 4
        Me.radNoteWeekly.Text = GenericCommManager.I18n.GetString("FRMD_WEEKLY_1804")
        '
        'radNoteMonthly
        '
        Me.radNoteMonthly.Location = New System.Drawing.Point(219, 133)
        Me.radNoteMonthly.Name = "radNoteMonthly"
        Me.radNoteMonthly.Size = New System.Drawing.Size(70, 24)
        Me.radNoteMonthly.TabIndex = 5
        Me.radNoteMonthly.Text = GenericCommManager.I18n.GetString("FRMD_MONTHLY_1802")
        '
        'radNoteYearly
        '
        Me.radNoteYearly.Location = New System.Drawing.Point(315, 133)
        Me.radNoteYearly.Name = "radNoteYearly"
        Me.radNoteYearly.Size = New System.Drawing.Size(70, 24)
        Me.radNoteYearly.TabIndex = 6
        Me.radNoteYearly.Text = GenericCommManager.I18n.GetString("FRMN_YEARLY_1873")
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(196, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 28)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(68, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 28)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'pnlNewButtons
        '
        Me.pnlNewButtons.Controls.Add(Me.btnOK)
        Me.pnlNewButtons.Controls.Add(Me.btnCancel)
        Me.pnlNewButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNewButtons.Location = New System.Drawing.Point(0, 166)
        Me.pnlNewButtons.Name = "pnlNewButtons"
        Me.pnlNewButtons.Size = New System.Drawing.Size(394, 48)
        Me.pnlNewButtons.TabIndex = 9
        '
        'frmNoteInput
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 214)
        Me.Controls.Add(Me.pnlNewButtons)
        Me.Controls.Add(Me.radNoteYearly)
        Me.Controls.Add(Me.radNoteMonthly)
        Me.Controls.Add(Me.radNoteWeekly)
        Me.Controls.Add(Me.radNoteOnetime)
        Me.Controls.Add(Me.lblNoteRecurrence)
        Me.Controls.Add(Me.txtNote)
        Me.Controls.Add(Me.lblNoteDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNoteInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRMN_NOTEINP_1874")
        Me.pnlNewButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
