<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmACCProgramWaterWindow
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

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents grpBoxNotes As System.Windows.Forms.GroupBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents grpBoxRange As System.Windows.Forms.GroupBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents timeStartTime As RenvaVio.ctlTimeControl
    Friend WithEvents timeEndTime As RenvaVio.ctlTimeControl
    Friend WithEvents CtlNoWaterWindowIndicator1 As RenvaVio.ctlNoWaterWindowIndicator
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblProgram As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.grpBoxNotes = New System.Windows.Forms.GroupBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.grpBoxRange = New System.Windows.Forms.GroupBox
        Me.lblProgram = New System.Windows.Forms.Label
        Me.CtlNoWaterWindowIndicator1 = New RenvaVio.ctlNoWaterWindowIndicator
        Me.timeStartTime = New RenvaVio.ctlTimeControl
        Me.timeEndTime = New RenvaVio.ctlTimeControl
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.grpBoxNotes.SuspendLayout()
        Me.grpBoxRange.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(261, 204)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.Location = New System.Drawing.Point(181, 204)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(8, 37)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(331, 40)
        Me.txtDescription.TabIndex = 12
        Me.txtDescription.Text = ""
        '
        'grpBoxNotes
        '
        Me.grpBoxNotes.Controls.Add(Me.txtDescription)
        Me.grpBoxNotes.Controls.Add(Me.lblNote)
        Me.grpBoxNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxNotes.Location = New System.Drawing.Point(0, 112)
        Me.grpBoxNotes.Name = "grpBoxNotes"
        Me.grpBoxNotes.Size = New System.Drawing.Size(346, 84)
        Me.grpBoxNotes.TabIndex = 13
        Me.grpBoxNotes.TabStop = False
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.Location = New System.Drawing.Point(10, 16)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(32, 16)
        Me.lblNote.TabIndex = 17
        Me.lblNote.Text = GenericCommManager.I18n.GetString("FRMA_NOTE_1739")
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrom.Location = New System.Drawing.Point(88, 37)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(35, 16)
        Me.lblFrom.TabIndex = 17
        Me.lblFrom.Text = GenericCommManager.I18n.GetString("FRMA_FROM_1740")
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTo.Location = New System.Drawing.Point(88, 58)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(21, 16)
        Me.lblTo.TabIndex = 16
        Me.lblTo.Text = GenericCommManager.I18n.GetString("FRMA_TO_1741")
        '
        'grpBoxRange
        '
        Me.grpBoxRange.Controls.Add(Me.lblProgram)
        Me.grpBoxRange.Controls.Add(Me.CtlNoWaterWindowIndicator1)
        Me.grpBoxRange.Controls.Add(Me.timeStartTime)
        Me.grpBoxRange.Controls.Add(Me.lblFrom)
        Me.grpBoxRange.Controls.Add(Me.lblTo)
        Me.grpBoxRange.Controls.Add(Me.timeEndTime)
        Me.grpBoxRange.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxRange.Location = New System.Drawing.Point(0, 8)
        Me.grpBoxRange.Name = "grpBoxRange"
        Me.grpBoxRange.Size = New System.Drawing.Size(346, 104)
        Me.grpBoxRange.TabIndex = 19
        Me.grpBoxRange.TabStop = False
        '
        'lblProgram
        '
        Me.lblProgram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgram.BackColor = System.Drawing.Color.Gainsboro
        Me.lblProgram.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgram.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgram.Location = New System.Drawing.Point(3, 8)
        Me.lblProgram.Name = "lblProgram"
        Me.lblProgram.Size = New System.Drawing.Size(341, 20)
        Me.lblProgram.TabIndex = 20
        Me.lblProgram.Text = GenericCommManager.I18n.GetString("FRMA_PROGRAM_1742")
        '
        'CtlNoWaterWindowIndicator1
        '
        Me.CtlNoWaterWindowIndicator1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlNoWaterWindowIndicator1.Location = New System.Drawing.Point(3, 79)
        Me.CtlNoWaterWindowIndicator1.Name = "CtlNoWaterWindowIndicator1"
        Me.CtlNoWaterWindowIndicator1.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator1.Size = New System.Drawing.Size(340, 22)
        Me.CtlNoWaterWindowIndicator1.TabIndex = 19
        '
        'timeStartTime
        '
        Me.timeStartTime.Location = New System.Drawing.Point(136, 35)
        Me.timeStartTime.Name = "timeStartTime"
        Me.timeStartTime.Size = New System.Drawing.Size(72, 20)
        Me.timeStartTime.TabIndex = 18
        Me.timeStartTime.Time = "12:00 AM"
        '
        'timeEndTime
        '
        Me.timeEndTime.Location = New System.Drawing.Point(136, 56)
        Me.timeEndTime.Name = "timeEndTime"
        Me.timeEndTime.Size = New System.Drawing.Size(72, 20)
        Me.timeEndTime.TabIndex = 18
        Me.timeEndTime.Time = "12:00 AM"
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(346, 8)
        Me.pnlTop.TabIndex = 20
        '
        'frmACCProgramWaterWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(346, 239)
        Me.Controls.Add(Me.grpBoxNotes)
        Me.Controls.Add(Me.grpBoxRange)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmACCProgramWaterWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRMA_ACCPROG_1743")
        Me.grpBoxNotes.ResumeLayout(False)
        Me.grpBoxRange.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
