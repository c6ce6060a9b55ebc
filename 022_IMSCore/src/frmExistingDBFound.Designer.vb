<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExistingDBFound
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExistingDBFound))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.lblTopMessage = New System.Windows.Forms.Label()
        Me.Splitter5 = New System.Windows.Forms.Splitter()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optOpenExisting = New System.Windows.Forms.RadioButton()
        Me.optCopyOverExisting = New System.Windows.Forms.RadioButton()
        Me.optSaveWithNewName = New System.Windows.Forms.RadioButton()
        Me.txtNewDatabase = New System.Windows.Forms.TextBox()
        Me.lblNewDB = New System.Windows.Forms.Label()
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar()
        Me.lblExisting = New System.Windows.Forms.Label()
        Me.lblExistingValue = New System.Windows.Forms.Label()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 316)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(507, 53)
        Me.pnlBottom.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(329, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 27)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(417, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 27)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Splitter1)
        Me.pnlTop.Controls.Add(Me.lblExistingValue)
        Me.pnlTop.Controls.Add(Me.lblExisting)
        Me.pnlTop.Controls.Add(Me.lblTopMessage)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(507, 110)
        Me.pnlTop.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 105)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(507, 5)
        Me.Splitter1.TabIndex = 32
        Me.Splitter1.TabStop = False
        '
        'lblTopMessage
        '
        Me.lblTopMessage.Location = New System.Drawing.Point(14, 18)
        Me.lblTopMessage.Name = "lblTopMessage"
        Me.lblTopMessage.Size = New System.Drawing.Size(481, 41)
        Me.lblTopMessage.TabIndex = 0
        Me.lblTopMessage.Text = GenericCommManager.I18n.GetString("FRME_ANEXIST_1919")
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 311)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(507, 5)
        Me.Splitter5.TabIndex = 31
        Me.Splitter5.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(507, 20)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = GenericCommManager.I18n.GetString("FRME_OPENOPT_1920")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optOpenExisting
        '
        Me.optOpenExisting.AutoSize = True
        Me.optOpenExisting.Location = New System.Drawing.Point(70, 141)
        Me.optOpenExisting.Name = "optOpenExisting"
        Me.optOpenExisting.Size = New System.Drawing.Size(350, 17)
        Me.optOpenExisting.TabIndex = 33
        Me.optOpenExisting.TabStop = True
        Me.optOpenExisting.Text = GenericCommManager.I18n.GetString("FRME_OPENTHE_1921")
        Me.optOpenExisting.UseVisualStyleBackColor = True
        '
        'optCopyOverExisting
        '
        Me.optCopyOverExisting.AutoSize = True
        Me.optCopyOverExisting.Location = New System.Drawing.Point(70, 173)
        Me.optCopyOverExisting.Name = "optCopyOverExisting"
        Me.optCopyOverExisting.Size = New System.Drawing.Size(294, 17)
        Me.optCopyOverExisting.TabIndex = 33
        Me.optCopyOverExisting.TabStop = True
        Me.optCopyOverExisting.Text = GenericCommManager.I18n.GetString("FRME_REPLACE_1922")
        Me.optCopyOverExisting.UseVisualStyleBackColor = True
        '
        'optSaveWithNewName
        '
        Me.optSaveWithNewName.AutoSize = True
        Me.optSaveWithNewName.Location = New System.Drawing.Point(70, 208)
        Me.optSaveWithNewName.Name = "optSaveWithNewName"
        Me.optSaveWithNewName.Size = New System.Drawing.Size(240, 17)
        Me.optSaveWithNewName.TabIndex = 33
        Me.optSaveWithNewName.TabStop = True
        Me.optSaveWithNewName.Text = GenericCommManager.I18n.GetString("FRME_SAVETHE_1923")
        Me.optSaveWithNewName.UseVisualStyleBackColor = True
        '
        'txtNewDatabase
        '
        Me.txtNewDatabase.Location = New System.Drawing.Point(187, 237)
        Me.txtNewDatabase.Name = "txtNewDatabase"
        Me.txtNewDatabase.Size = New System.Drawing.Size(306, 20)
        Me.txtNewDatabase.TabIndex = 34
        Me.txtNewDatabase.Visible = False
        '
        'lblNewDB
        '
        Me.lblNewDB.AutoSize = True
        Me.lblNewDB.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewDB.Location = New System.Drawing.Point(67, 237)
        Me.lblNewDB.Name = "lblNewDB"
        Me.lblNewDB.Size = New System.Drawing.Size(72, 13)
        Me.lblNewDB.TabIndex = 35
        Me.lblNewDB.Text = GenericCommManager.I18n.GetString("FRME_NEWNAME_1924")
        Me.lblNewDB.Visible = False
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Location = New System.Drawing.Point(10, 263)
        Me.CtlProgressBar1.Message = ""
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0
        Me.CtlProgressBar1.Size = New System.Drawing.Size(483, 37)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.Rounded
        Me.CtlProgressBar1.TabIndex = 36
        '
        'lblExisting
        '
        Me.lblExisting.AutoSize = True
        Me.lblExisting.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExisting.Location = New System.Drawing.Point(67, 69)
        Me.lblExisting.Name = "lblExisting"
        Me.lblExisting.Size = New System.Drawing.Size(101, 13)
        Me.lblExisting.TabIndex = 35
        Me.lblExisting.Text = GenericCommManager.I18n.GetString("FRME_DATABAS_1925")
        '
        'lblExistingValue
        '
        Me.lblExistingValue.BackColor = System.Drawing.Color.Gainsboro
        Me.lblExistingValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExistingValue.Location = New System.Drawing.Point(187, 69)
        Me.lblExistingValue.Name = "lblExistingValue"
        Me.lblExistingValue.Size = New System.Drawing.Size(306, 18)
        Me.lblExistingValue.TabIndex = 35
        Me.lblExistingValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmExistingDBFound
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 369)
        Me.Controls.Add(Me.CtlProgressBar1)
        Me.Controls.Add(Me.lblNewDB)
        Me.Controls.Add(Me.txtNewDatabase)
        Me.Controls.Add(Me.optSaveWithNewName)
        Me.Controls.Add(Me.optCopyOverExisting)
        Me.Controls.Add(Me.optOpenExisting)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Splitter5)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExistingDBFound"
        Me.Text = GenericCommManager.I18n.GetString("FRME_EXISTIN_1926")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTopMessage As System.Windows.Forms.Label
    Friend WithEvents optOpenExisting As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents optCopyOverExisting As System.Windows.Forms.RadioButton
    Friend WithEvents optSaveWithNewName As System.Windows.Forms.RadioButton
    Friend WithEvents txtNewDatabase As System.Windows.Forms.TextBox
    Friend WithEvents lblNewDB As System.Windows.Forms.Label
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblExistingValue As System.Windows.Forms.Label
    Friend WithEvents lblExisting As System.Windows.Forms.Label
End Class
