Imports GenericCommManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgramSel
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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents radProgF As System.Windows.Forms.RadioButton
    Friend WithEvents radProgE As System.Windows.Forms.RadioButton
    Friend WithEvents radProgD As System.Windows.Forms.RadioButton
    Friend WithEvents radProgC As System.Windows.Forms.RadioButton
    Friend WithEvents radProgB As System.Windows.Forms.RadioButton
    Friend WithEvents radProgA As System.Windows.Forms.RadioButton
    Friend WithEvents grpStationBeginning As System.Windows.Forms.GroupBox
    Friend WithEvents grpPrograms As System.Windows.Forms.GroupBox
    Friend WithEvents udStartStation As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartPT As System.Windows.Forms.Label
    Friend WithEvents cboStartType As System.Windows.Forms.ComboBox
    Friend WithEvents cboBeginningStationDevice As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.radProgF = New System.Windows.Forms.RadioButton
        Me.radProgE = New System.Windows.Forms.RadioButton
        Me.radProgD = New System.Windows.Forms.RadioButton
        Me.radProgC = New System.Windows.Forms.RadioButton
        Me.radProgB = New System.Windows.Forms.RadioButton
        Me.radProgA = New System.Windows.Forms.RadioButton
        Me.udStartStation = New System.Windows.Forms.NumericUpDown
        Me.lblStartPT = New System.Windows.Forms.Label
        Me.grpPrograms = New System.Windows.Forms.GroupBox
        Me.grpStationBeginning = New System.Windows.Forms.GroupBox
        Me.cboBeginningStationDevice = New System.Windows.Forms.ComboBox
        Me.cboStartType = New System.Windows.Forms.ComboBox
        CType(Me.udStartStation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPrograms.SuspendLayout()
        Me.grpStationBeginning.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(160, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = i18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(85, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 17
        Me.btnOK.Text = i18n.GetString("FRMA_OK_150")
        '
        'radProgF
        '
        Me.radProgF.Location = New System.Drawing.Point(64, 148)
        Me.radProgF.Name = "radProgF"
        Me.radProgF.TabIndex = 14
        Me.radProgF.Text = i18n.GetString("SYNC_PROGRAM_703")
        Me.radProgF.Visible = False
        '
        'radProgE
        '
        Me.radProgE.Location = New System.Drawing.Point(64, 120)
        Me.radProgE.Name = "radProgE"
        Me.radProgE.TabIndex = 13
        Me.radProgE.Text = i18n.GetString("SYNC_PROGRAM_702")
        Me.radProgE.Visible = False
        '
        'radProgD
        '
        Me.radProgD.Location = New System.Drawing.Point(64, 96)
        Me.radProgD.Name = "radProgD"
        Me.radProgD.TabIndex = 12
        Me.radProgD.Text = i18n.GetString("SYNC_PROGRAM_701")
        Me.radProgD.Visible = False
        '
        'radProgC
        '
        Me.radProgC.Location = New System.Drawing.Point(64, 72)
        Me.radProgC.Name = "radProgC"
        Me.radProgC.TabIndex = 11
        Me.radProgC.Text = i18n.GetString("SYNC_PROGRAM_700")
        '
        'radProgB
        '
        Me.radProgB.Location = New System.Drawing.Point(64, 48)
        Me.radProgB.Name = "radProgB"
        Me.radProgB.TabIndex = 10
        Me.radProgB.Text = i18n.GetString("SYNC_PROGRAM_699")
        '
        'radProgA
        '
        Me.radProgA.Checked = True
        Me.radProgA.Location = New System.Drawing.Point(64, 21)
        Me.radProgA.Name = "radProgA"
        Me.radProgA.TabIndex = 9
        Me.radProgA.TabStop = True
        Me.radProgA.Text = i18n.GetString("SYNC_PROGRAM_698")
        '
        'udStartStation
        '
        Me.udStartStation.Location = New System.Drawing.Point(184, 26)
        Me.udStartStation.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.udStartStation.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udStartStation.Name = "udStartStation"
        Me.udStartStation.Size = New System.Drawing.Size(32, 20)
        Me.udStartStation.TabIndex = 19
        Me.udStartStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udStartStation.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udStartStation.Visible = False
        '
        'lblStartPT
        '
        Me.lblStartPT.AutoSize = True
        Me.lblStartPT.Location = New System.Drawing.Point(19, 27)
        Me.lblStartPT.Name = "lblStartPT"
        Me.lblStartPT.Size = New System.Drawing.Size(46, 16)
        Me.lblStartPT.TabIndex = 15
        Me.lblStartPT.Text = i18n.GetString("FRMP_BEGINAT_1016")
        '
        'grpPrograms
        '
        Me.grpPrograms.Controls.Add(Me.radProgF)
        Me.grpPrograms.Controls.Add(Me.radProgE)
        Me.grpPrograms.Controls.Add(Me.radProgD)
        Me.grpPrograms.Controls.Add(Me.radProgC)
        Me.grpPrograms.Controls.Add(Me.radProgB)
        Me.grpPrograms.Controls.Add(Me.radProgA)
        Me.grpPrograms.Location = New System.Drawing.Point(8, 8)
        Me.grpPrograms.Name = "grpPrograms"
        Me.grpPrograms.Size = New System.Drawing.Size(224, 184)
        Me.grpPrograms.TabIndex = 20
        Me.grpPrograms.TabStop = False
        Me.grpPrograms.Text = i18n.GetString("FRMP_SELECTA_1017")
        '
        'grpStationBeginning
        '
        Me.grpStationBeginning.Controls.Add(Me.cboBeginningStationDevice)
        Me.grpStationBeginning.Controls.Add(Me.cboStartType)
        Me.grpStationBeginning.Controls.Add(Me.udStartStation)
        Me.grpStationBeginning.Controls.Add(Me.lblStartPT)
        Me.grpStationBeginning.Location = New System.Drawing.Point(8, 200)
        Me.grpStationBeginning.Name = "grpStationBeginning"
        Me.grpStationBeginning.Size = New System.Drawing.Size(224, 64)
        Me.grpStationBeginning.TabIndex = 22
        Me.grpStationBeginning.TabStop = False
        '
        'cboBeginningStationDevice
        '
        Me.cboBeginningStationDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBeginningStationDevice.Location = New System.Drawing.Point(144, 25)
        Me.cboBeginningStationDevice.Name = "cboBeginningStationDevice"
        Me.cboBeginningStationDevice.Size = New System.Drawing.Size(72, 21)
        Me.cboBeginningStationDevice.TabIndex = 21
        '
        'cboStartType
        '
        Me.cboStartType.Items.AddRange(New Object() {i18n.GetString("FRMA_STATION_871"), i18n.GetString("FRMP_SSG_1018")})
        Me.cboStartType.Location = New System.Drawing.Point(72, 25)
        Me.cboStartType.Name = "cboStartType"
        Me.cboStartType.Size = New System.Drawing.Size(72, 21)
        Me.cboStartType.TabIndex = 20
        Me.cboStartType.Text = i18n.GetString("FRMA_STATION_871")
        '
        'frmProgramSel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(242, 303)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpStationBeginning)
        Me.Controls.Add(Me.grpPrograms)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgramSel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = i18n.GetString("FRMP_PROGRAM_1019")
        CType(Me.udStartStation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPrograms.ResumeLayout(False)
        Me.grpStationBeginning.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
