Partial Class frmAdd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpBoxAddSite As System.Windows.Forms.GroupBox
    Friend WithEvents optConventionalSite As System.Windows.Forms.RadioButton
    Friend WithEvents optACCSite As System.Windows.Forms.RadioButton
    Friend WithEvents grpBoxAddController As System.Windows.Forms.GroupBox
    Friend WithEvents cboControllerType As System.Windows.Forms.ComboBox
    Friend WithEvents lblControllerType As System.Windows.Forms.Label
    Friend WithEvents udStationCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStationCount As System.Windows.Forms.Label
    Friend WithEvents grpBoxAddStations As System.Windows.Forms.GroupBox
    Friend WithEvents lblStationsToAdd As System.Windows.Forms.Label
    Friend WithEvents cboStationsToAdd As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents chkDecoder As System.Windows.Forms.CheckBox
    Friend WithEvents cboAddresses As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdd))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpBoxAddSite = New System.Windows.Forms.GroupBox
        Me.optConventionalSite = New System.Windows.Forms.RadioButton
        Me.optACCSite = New System.Windows.Forms.RadioButton
        Me.grpBoxAddController = New System.Windows.Forms.GroupBox
        Me.cboAddresses = New System.Windows.Forms.ComboBox
        Me.chkDecoder = New System.Windows.Forms.CheckBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.udStationCount = New System.Windows.Forms.NumericUpDown
        Me.lblControllerType = New System.Windows.Forms.Label
        Me.cboControllerType = New System.Windows.Forms.ComboBox
        Me.lblStationCount = New System.Windows.Forms.Label
        Me.grpBoxAddStations = New System.Windows.Forms.GroupBox
        Me.cboStationsToAdd = New System.Windows.Forms.ComboBox
        Me.lblStationsToAdd = New System.Windows.Forms.Label
        Me.grpBoxAddSite.SuspendLayout()
        Me.grpBoxAddController.SuspendLayout()
        CType(Me.udStationCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxAddStations.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(242, 123)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "FRMA_OK_150error"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(315, 123)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "FRMA_CANCEL_149error"
        '
        'grpBoxAddSite
        '
        Me.grpBoxAddSite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxAddSite.Controls.Add(Me.optConventionalSite)
        Me.grpBoxAddSite.Controls.Add(Me.optACCSite)
        Me.grpBoxAddSite.Location = New System.Drawing.Point(6, 6)
        Me.grpBoxAddSite.Name = "grpBoxAddSite"
        Me.grpBoxAddSite.Size = New System.Drawing.Size(381, 106)
        Me.grpBoxAddSite.TabIndex = 1
        Me.grpBoxAddSite.TabStop = False
        '
        'optConventionalSite
        '
        Me.optConventionalSite.Location = New System.Drawing.Point(56, 43)
        Me.optConventionalSite.Name = "optConventionalSite"
        Me.optConventionalSite.Size = New System.Drawing.Size(120, 24)
        Me.optConventionalSite.TabIndex = 0
        Me.optConventionalSite.Text = "FRMA_TRADITI_852error"
        '
        'optACCSite
        '
        Me.optACCSite.Checked = True
        Me.optACCSite.Location = New System.Drawing.Point(236, 43)
        Me.optACCSite.Name = "optACCSite"
        Me.optACCSite.Size = New System.Drawing.Size(88, 24)
        Me.optACCSite.TabIndex = 0
        Me.optACCSite.TabStop = True
        Me.optACCSite.Text = "FRMA_ACCSITE_853error"
        '
        'grpBoxAddController
        '
        Me.grpBoxAddController.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxAddController.Controls.Add(Me.cboAddresses)
        Me.grpBoxAddController.Controls.Add(Me.chkDecoder)
        Me.grpBoxAddController.Controls.Add(Me.lblAddress)
        Me.grpBoxAddController.Controls.Add(Me.udStationCount)
        Me.grpBoxAddController.Controls.Add(Me.lblControllerType)
        Me.grpBoxAddController.Controls.Add(Me.cboControllerType)
        Me.grpBoxAddController.Controls.Add(Me.lblStationCount)
        Me.grpBoxAddController.Location = New System.Drawing.Point(6, 148)
        Me.grpBoxAddController.Name = "grpBoxAddController"
        Me.grpBoxAddController.Size = New System.Drawing.Size(381, 108)
        Me.grpBoxAddController.TabIndex = 2
        Me.grpBoxAddController.TabStop = False
        '
        'cboAddresses
        '
        Me.cboAddresses.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAddresses.Location = New System.Drawing.Point(307, 79)
        Me.cboAddresses.Name = "cboAddresses"
        Me.cboAddresses.Size = New System.Drawing.Size(64, 21)
        Me.cboAddresses.TabIndex = 6
        Me.cboAddresses.Visible = False
        '
        'chkDecoder
        '
        Me.chkDecoder.Location = New System.Drawing.Point(26, 80)
        Me.chkDecoder.Name = "chkDecoder"
        Me.chkDecoder.Size = New System.Drawing.Size(110, 16)
        Me.chkDecoder.TabIndex = 5
        Me.chkDecoder.Text = "FRMA_DECODER_854error"
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(160, 81)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(140, 13)
        Me.lblAddress.TabIndex = 3
        Me.lblAddress.Text = "FRMA_ADDRESS_855error"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAddress.Visible = False
        '
        'udStationCount
        '
        Me.udStationCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udStationCount.Location = New System.Drawing.Point(307, 48)
        Me.udStationCount.Name = "udStationCount"
        Me.udStationCount.Size = New System.Drawing.Size(64, 20)
        Me.udStationCount.TabIndex = 2
        '
        'lblControllerType
        '
        Me.lblControllerType.AutoSize = True
        Me.lblControllerType.Location = New System.Drawing.Point(26, 20)
        Me.lblControllerType.Name = "lblControllerType"
        Me.lblControllerType.Size = New System.Drawing.Size(140, 13)
        Me.lblControllerType.TabIndex = 1
        Me.lblControllerType.Text = "FRMA_CONTROL_856error"
        '
        'cboControllerType
        '
        Me.cboControllerType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboControllerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboControllerType.Location = New System.Drawing.Point(187, 18)
        Me.cboControllerType.Name = "cboControllerType"
        Me.cboControllerType.Size = New System.Drawing.Size(184, 21)
        Me.cboControllerType.TabIndex = 0
        '
        'lblStationCount
        '
        Me.lblStationCount.AutoSize = True
        Me.lblStationCount.Location = New System.Drawing.Point(160, 50)
        Me.lblStationCount.Name = "lblStationCount"
        Me.lblStationCount.Size = New System.Drawing.Size(135, 13)
        Me.lblStationCount.TabIndex = 1
        Me.lblStationCount.Text = "FRMA_STATION_857error"
        '
        'grpBoxAddStations
        '
        Me.grpBoxAddStations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxAddStations.Controls.Add(Me.cboStationsToAdd)
        Me.grpBoxAddStations.Controls.Add(Me.lblStationsToAdd)
        Me.grpBoxAddStations.Location = New System.Drawing.Point(6, 267)
        Me.grpBoxAddStations.Name = "grpBoxAddStations"
        Me.grpBoxAddStations.Size = New System.Drawing.Size(381, 106)
        Me.grpBoxAddStations.TabIndex = 2
        Me.grpBoxAddStations.TabStop = False
        '
        'cboStationsToAdd
        '
        Me.cboStationsToAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStationsToAdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStationsToAdd.Location = New System.Drawing.Point(307, 47)
        Me.cboStationsToAdd.Name = "cboStationsToAdd"
        Me.cboStationsToAdd.Size = New System.Drawing.Size(63, 21)
        Me.cboStationsToAdd.TabIndex = 4
        '
        'lblStationsToAdd
        '
        Me.lblStationsToAdd.AutoSize = True
        Me.lblStationsToAdd.Location = New System.Drawing.Point(24, 48)
        Me.lblStationsToAdd.Name = "lblStationsToAdd"
        Me.lblStationsToAdd.Size = New System.Drawing.Size(140, 13)
        Me.lblStationsToAdd.TabIndex = 1
        Me.lblStationsToAdd.Text = "FRMA_ENTERTH_858error"
        '
        'frmAdd
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(397, 379)
        Me.Controls.Add(Me.grpBoxAddController)
        Me.Controls.Add(Me.grpBoxAddSite)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpBoxAddStations)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRMA_FRMADD_2076error"
        Me.grpBoxAddSite.ResumeLayout(False)
        Me.grpBoxAddController.ResumeLayout(False)
        Me.grpBoxAddController.PerformLayout()
        CType(Me.udStationCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxAddStations.ResumeLayout(False)
        Me.grpBoxAddStations.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
