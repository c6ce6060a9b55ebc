Partial Class ctlSiteInformation
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSiteInformation))
        Me.UltraGroupBox1 = New RenvaVio.UltraGroupBoxCustom
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlSiteComm = New RenvaVio.ctlFlickerFreePanel
        Me.pnlCommRight = New RenvaVio.ctlFlickerFreePanel
        Me.pnlCommEnabled = New RenvaVio.ctlFlickerFreePanel
        Me.chkWriteDelay = New System.Windows.Forms.CheckBox
        Me.CtlCommEnabled1 = New RenvaVio.ctlCommEnabled
        Me.pnlPhone = New RenvaVio.ctlFlickerFreePanel
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtPhoneNumber = New System.Windows.Forms.TextBox
        Me.pnlComm = New RenvaVio.ctlFlickerFreePanel
        Me.Label7 = New System.Windows.Forms.Label
        Me.cboCommType = New System.Windows.Forms.ComboBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlCommLeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblWriteDelay = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblPhone = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblSiteCommHeader = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlWaterSettings = New RenvaVio.ctlFlickerFreePanel
        Me.Label4 = New System.Windows.Forms.Label
        Me.pnlVerMaxFlow = New RenvaVio.ctlFlickerFreePanel
        Me.udVerifyFlow = New System.Windows.Forms.NumericUpDown
        Me.lblSpacer = New System.Windows.Forms.Label
        Me.cboGPM = New System.Windows.Forms.ComboBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlWaterFlowSettingsLeft = New RenvaVio.ctlFlickerFreePanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblWaterFlowHeader = New System.Windows.Forms.Label
        Me.splHor1 = New System.Windows.Forms.Splitter
        Me.pnlProps = New RenvaVio.ctlFlickerFreePanel
        Me.pnlPropsFill = New RenvaVio.ctlFlickerFreePanel
        Me.txtSiteNotes = New System.Windows.Forms.TextBox
        Me.txtSiteName = New System.Windows.Forms.TextBox
        Me.splVer1 = New System.Windows.Forms.Splitter
        Me.pnlPropsLeft = New RenvaVio.ctlFlickerFreePanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblSiteName = New System.Windows.Forms.Label
        Me.lblSiteSettingsHeader = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.pnlSiteComm.SuspendLayout()
        Me.pnlCommRight.SuspendLayout()
        Me.pnlCommEnabled.SuspendLayout()
        Me.pnlPhone.SuspendLayout()
        Me.pnlComm.SuspendLayout()
        Me.pnlCommLeft.SuspendLayout()
        Me.pnlWaterSettings.SuspendLayout()
        Me.pnlVerMaxFlow.SuspendLayout()
        CType(Me.udVerifyFlow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWaterFlowSettingsLeft.SuspendLayout()
        Me.pnlProps.SuspendLayout()
        Me.pnlPropsFill.SuspendLayout()
        Me.pnlPropsLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'Appearance1
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        resources.ApplyResources(Appearance1.FontData, "Appearance1.FontData")
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ForceApplyResources = "FontData|"
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance1
        Me.UltraGroupBox1.Controls.Add(Me.Splitter4)
        Me.UltraGroupBox1.Controls.Add(Me.pnlSiteComm)
        Me.UltraGroupBox1.Controls.Add(Me.Splitter2)
        Me.UltraGroupBox1.Controls.Add(Me.pnlWaterSettings)
        Me.UltraGroupBox1.Controls.Add(Me.splHor1)
        Me.UltraGroupBox1.Controls.Add(Me.pnlProps)
        Me.UltraGroupBox1.Controls.Add(Me.lblSiteSettingsHeader)
        resources.ApplyResources(Me.UltraGroupBox1, "UltraGroupBox1")
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter4, "Splitter4")
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.TabStop = False
        '
        'pnlSiteComm
        '
        Me.pnlSiteComm.Controls.Add(Me.pnlCommRight)
        Me.pnlSiteComm.Controls.Add(Me.Splitter3)
        Me.pnlSiteComm.Controls.Add(Me.pnlCommLeft)
        Me.pnlSiteComm.Controls.Add(Me.lblSiteCommHeader)
        resources.ApplyResources(Me.pnlSiteComm, "pnlSiteComm")
        Me.pnlSiteComm.Name = "pnlSiteComm"
        '
        'pnlCommRight
        '
        Me.pnlCommRight.Controls.Add(Me.pnlCommEnabled)
        Me.pnlCommRight.Controls.Add(Me.pnlPhone)
        Me.pnlCommRight.Controls.Add(Me.pnlComm)
        resources.ApplyResources(Me.pnlCommRight, "pnlCommRight")
        Me.pnlCommRight.Name = "pnlCommRight"
        '
        'pnlCommEnabled
        '
        Me.pnlCommEnabled.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCommEnabled.Controls.Add(Me.chkWriteDelay)
        Me.pnlCommEnabled.Controls.Add(Me.CtlCommEnabled1)
        resources.ApplyResources(Me.pnlCommEnabled, "pnlCommEnabled")
        Me.pnlCommEnabled.Name = "pnlCommEnabled"
        '
        'chkWriteDelay
        '
        resources.ApplyResources(Me.chkWriteDelay, "chkWriteDelay")
        Me.chkWriteDelay.Name = "chkWriteDelay"
        Me.chkWriteDelay.UseVisualStyleBackColor = True
        '
        'CtlCommEnabled1
        '
        resources.ApplyResources(Me.CtlCommEnabled1, "CtlCommEnabled1")
        Me.CtlCommEnabled1.Name = "CtlCommEnabled1"
        Me.CtlCommEnabled1.SelectedObject = Nothing
        '
        'pnlPhone
        '
        Me.pnlPhone.Controls.Add(Me.Label8)
        Me.pnlPhone.Controls.Add(Me.txtPhoneNumber)
        resources.ApplyResources(Me.pnlPhone, "pnlPhone")
        Me.pnlPhone.Name = "pnlPhone"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Gainsboro
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtPhoneNumber
        '
        resources.ApplyResources(Me.txtPhoneNumber, "txtPhoneNumber")
        Me.txtPhoneNumber.Name = "txtPhoneNumber"
        '
        'pnlComm
        '
        Me.pnlComm.Controls.Add(Me.Label7)
        Me.pnlComm.Controls.Add(Me.cboCommType)
        resources.ApplyResources(Me.pnlComm, "pnlComm")
        Me.pnlComm.Name = "pnlComm"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Gainsboro
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'cboCommType
        '
        resources.ApplyResources(Me.cboCommType, "cboCommType")
        Me.cboCommType.Name = "cboCommType"
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter3, "Splitter3")
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.TabStop = False
        '
        'pnlCommLeft
        '
        Me.pnlCommLeft.Controls.Add(Me.lblWriteDelay)
        Me.pnlCommLeft.Controls.Add(Me.Label6)
        Me.pnlCommLeft.Controls.Add(Me.lblPhone)
        Me.pnlCommLeft.Controls.Add(Me.Label10)
        resources.ApplyResources(Me.pnlCommLeft, "pnlCommLeft")
        Me.pnlCommLeft.Name = "pnlCommLeft"
        '
        'lblWriteDelay
        '
        Me.lblWriteDelay.BackColor = System.Drawing.Color.Gainsboro
        Me.lblWriteDelay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblWriteDelay, "lblWriteDelay")
        Me.lblWriteDelay.Name = "lblWriteDelay"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Gainsboro
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblPhone
        '
        Me.lblPhone.BackColor = System.Drawing.Color.Gainsboro
        Me.lblPhone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblPhone, "lblPhone")
        Me.lblPhone.Name = "lblPhone"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Gainsboro
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'lblSiteCommHeader
        '
        Me.lblSiteCommHeader.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.lblSiteCommHeader, "lblSiteCommHeader")
        Me.lblSiteCommHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSiteCommHeader.Name = "lblSiteCommHeader"
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter2, "Splitter2")
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.TabStop = False
        '
        'pnlWaterSettings
        '
        Me.pnlWaterSettings.Controls.Add(Me.Label4)
        Me.pnlWaterSettings.Controls.Add(Me.pnlVerMaxFlow)
        Me.pnlWaterSettings.Controls.Add(Me.Splitter1)
        Me.pnlWaterSettings.Controls.Add(Me.pnlWaterFlowSettingsLeft)
        Me.pnlWaterSettings.Controls.Add(Me.lblWaterFlowHeader)
        resources.ApplyResources(Me.pnlWaterSettings, "pnlWaterSettings")
        Me.pnlWaterSettings.Name = "pnlWaterSettings"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Gainsboro
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'pnlVerMaxFlow
        '
        Me.pnlVerMaxFlow.Controls.Add(Me.udVerifyFlow)
        Me.pnlVerMaxFlow.Controls.Add(Me.lblSpacer)
        Me.pnlVerMaxFlow.Controls.Add(Me.cboGPM)
        resources.ApplyResources(Me.pnlVerMaxFlow, "pnlVerMaxFlow")
        Me.pnlVerMaxFlow.Name = "pnlVerMaxFlow"
        '
        'udVerifyFlow
        '
        resources.ApplyResources(Me.udVerifyFlow, "udVerifyFlow")
        Me.udVerifyFlow.Maximum = New Decimal(New Integer() {15000, 0, 0, 0})
        Me.udVerifyFlow.Name = "udVerifyFlow"
        '
        'lblSpacer
        '
        Me.lblSpacer.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSpacer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblSpacer, "lblSpacer")
        Me.lblSpacer.Name = "lblSpacer"
        '
        'cboGPM
        '
        resources.ApplyResources(Me.cboGPM, "cboGPM")
        Me.cboGPM.Items.AddRange(New Object() {resources.GetString("cboGPM.Items")})
        Me.cboGPM.Name = "cboGPM"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'pnlWaterFlowSettingsLeft
        '
        Me.pnlWaterFlowSettingsLeft.Controls.Add(Me.Label5)
        Me.pnlWaterFlowSettingsLeft.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.pnlWaterFlowSettingsLeft, "pnlWaterFlowSettingsLeft")
        Me.pnlWaterFlowSettingsLeft.Name = "pnlWaterFlowSettingsLeft"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Gainsboro
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblWaterFlowHeader
        '
        Me.lblWaterFlowHeader.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.lblWaterFlowHeader, "lblWaterFlowHeader")
        Me.lblWaterFlowHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWaterFlowHeader.Name = "lblWaterFlowHeader"
        '
        'splHor1
        '
        Me.splHor1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splHor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splHor1, "splHor1")
        Me.splHor1.Name = "splHor1"
        Me.splHor1.TabStop = False
        '
        'pnlProps
        '
        Me.pnlProps.Controls.Add(Me.pnlPropsFill)
        Me.pnlProps.Controls.Add(Me.splVer1)
        Me.pnlProps.Controls.Add(Me.pnlPropsLeft)
        resources.ApplyResources(Me.pnlProps, "pnlProps")
        Me.pnlProps.Name = "pnlProps"
        '
        'pnlPropsFill
        '
        Me.pnlPropsFill.Controls.Add(Me.txtSiteNotes)
        Me.pnlPropsFill.Controls.Add(Me.txtSiteName)
        resources.ApplyResources(Me.pnlPropsFill, "pnlPropsFill")
        Me.pnlPropsFill.Name = "pnlPropsFill"
        '
        'txtSiteNotes
        '
        resources.ApplyResources(Me.txtSiteNotes, "txtSiteNotes")
        Me.txtSiteNotes.Name = "txtSiteNotes"
        '
        'txtSiteName
        '
        resources.ApplyResources(Me.txtSiteName, "txtSiteName")
        Me.txtSiteName.Name = "txtSiteName"
        '
        'splVer1
        '
        Me.splVer1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splVer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splVer1, "splVer1")
        Me.splVer1.Name = "splVer1"
        Me.splVer1.TabStop = False
        '
        'pnlPropsLeft
        '
        Me.pnlPropsLeft.Controls.Add(Me.Label1)
        Me.pnlPropsLeft.Controls.Add(Me.lblDescription)
        Me.pnlPropsLeft.Controls.Add(Me.lblSiteName)
        resources.ApplyResources(Me.pnlPropsLeft, "pnlPropsLeft")
        Me.pnlPropsLeft.Name = "pnlPropsLeft"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Gainsboro
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblSiteName
        '
        Me.lblSiteName.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSiteName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblSiteName, "lblSiteName")
        Me.lblSiteName.Name = "lblSiteName"
        '
        'lblSiteSettingsHeader
        '
        Me.lblSiteSettingsHeader.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.lblSiteSettingsHeader, "lblSiteSettingsHeader")
        Me.lblSiteSettingsHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSiteSettingsHeader.Name = "lblSiteSettingsHeader"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'ctlSiteInformation
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Name = "ctlSiteInformation"
        resources.ApplyResources(Me, "$this")
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.pnlSiteComm.ResumeLayout(False)
        Me.pnlCommRight.ResumeLayout(False)
        Me.pnlCommEnabled.ResumeLayout(False)
        Me.pnlCommEnabled.PerformLayout()
        Me.pnlPhone.ResumeLayout(False)
        Me.pnlPhone.PerformLayout()
        Me.pnlComm.ResumeLayout(False)
        Me.pnlCommLeft.ResumeLayout(False)
        Me.pnlWaterSettings.ResumeLayout(False)
        Me.pnlVerMaxFlow.ResumeLayout(False)
        CType(Me.udVerifyFlow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWaterFlowSettingsLeft.ResumeLayout(False)
        Me.pnlProps.ResumeLayout(False)
        Me.pnlPropsFill.ResumeLayout(False)
        Me.pnlPropsFill.PerformLayout()
        Me.pnlPropsLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkWriteDelay As System.Windows.Forms.CheckBox
    Friend WithEvents lblWriteDelay As System.Windows.Forms.Label
    Friend WithEvents udVerifyFlow As System.Windows.Forms.NumericUpDown
    Friend WithEvents CtlCommEnabled1 As RenvaVio.ctlCommEnabled
    Friend WithEvents UltraGroupBox1 As RenvaVio.UltraGroupBoxCustom
    Friend WithEvents lblSiteName As System.Windows.Forms.Label
    Friend WithEvents txtSiteName As System.Windows.Forms.TextBox
    Friend WithEvents cboGPM As System.Windows.Forms.ComboBox
    Friend WithEvents cboCommType As System.Windows.Forms.ComboBox
    Friend WithEvents txtPhoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblSiteSettingsHeader As System.Windows.Forms.Label
    Friend WithEvents pnlProps As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtSiteNotes As System.Windows.Forms.TextBox
    Friend WithEvents pnlPropsFill As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlPropsLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents splHor1 As System.Windows.Forms.Splitter
    Friend WithEvents splVer1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlWaterSettings As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblWaterFlowHeader As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlWaterFlowSettingsLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlVerMaxFlow As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblSiteCommHeader As System.Windows.Forms.Label
    Friend WithEvents pnlCommRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlComm As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlPhone As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents pnlSiteComm As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlCommLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlCommEnabled As RenvaVio.ctlFlickerFreePanel
End Class
