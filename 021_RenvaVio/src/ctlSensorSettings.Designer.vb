Imports GenericCommManager

Partial Class ctlSensorSettings
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents CtlCustomVScroll1 As ctlCustomScroller
    Friend WithEvents CtlCustomVScroll2 As ctlCustomScroller
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cboSensorModel As System.Windows.Forms.ComboBox
    Friend WithEvents cboSensorResponse As System.Windows.Forms.ComboBox
    Friend WithEvents txtStartupDelay As System.Windows.Forms.TextBox
    Friend WithEvents txtInterruptPeriod As System.Windows.Forms.TextBox
    Friend WithEvents lblSensorModel As System.Windows.Forms.Label
    Friend WithEvents lblSensorResponse As System.Windows.Forms.Label
    Friend WithEvents lblStartupDelay As System.Windows.Forms.Label
    Friend WithEvents lblInterruptPeriod As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSensorSettings))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.cboSensorModel = New System.Windows.Forms.ComboBox
        Me.cboSensorResponse = New System.Windows.Forms.ComboBox
        Me.txtStartupDelay = New System.Windows.Forms.TextBox
        Me.txtInterruptPeriod = New System.Windows.Forms.TextBox
        Me.lblSensorModel = New System.Windows.Forms.Label
        Me.lblSensorResponse = New System.Windows.Forms.Label
        Me.lblStartupDelay = New System.Windows.Forms.Label
        Me.lblInterruptPeriod = New System.Windows.Forms.Label
        Me.CtlCustomVScroll1 = New RenvaVio.ctlCustomScroller
        Me.CtlCustomVScroll2 = New RenvaVio.ctlCustomScroller
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'cboSensorModel
        '
        resources.ApplyResources(Me.cboSensorModel, "cboSensorModel")
        Me.cboSensorModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSensorModel.Name = "cboSensorModel"
        '
        'cboSensorResponse
        '
        resources.ApplyResources(Me.cboSensorResponse, "cboSensorResponse")
        Me.cboSensorResponse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSensorResponse.Name = "cboSensorResponse"
        '
        'txtStartupDelay
        '
        resources.ApplyResources(Me.txtStartupDelay, "txtStartupDelay")
        Me.txtStartupDelay.Name = "txtStartupDelay"
        '
        'txtInterruptPeriod
        '
        resources.ApplyResources(Me.txtInterruptPeriod, "txtInterruptPeriod")
        Me.txtInterruptPeriod.Name = "txtInterruptPeriod"
        '
        'lblSensorModel
        '
        resources.ApplyResources(Me.lblSensorModel, "lblSensorModel")
        Me.lblSensorModel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSensorModel.Name = "lblSensorModel"
        Me.lblSensorModel.Text = I18n.GetString("CTLS_MODEL_2057")
        '
        'lblSensorResponse
        '
        resources.ApplyResources(Me.lblSensorResponse, "lblSensorResponse")
        Me.lblSensorResponse.BackColor = System.Drawing.SystemColors.Control
        Me.lblSensorResponse.Name = "lblSensorResponse"
        Me.lblSensorResponse.Text = I18n.GetString("FRMD_RESPONS_1790")
        '
        'lblStartupDelay
        '
        resources.ApplyResources(Me.lblStartupDelay, "lblStartupDelay")
        Me.lblStartupDelay.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartupDelay.Name = "lblStartupDelay"
        Me.lblStartupDelay.Text = I18n.GetString("CTLS_DELAYSE_2058")
        '
        'lblInterruptPeriod
        '
        resources.ApplyResources(Me.lblInterruptPeriod, "lblInterruptPeriod")
        Me.lblInterruptPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.lblInterruptPeriod.Name = "lblInterruptPeriod"
        Me.lblInterruptPeriod.Text = I18n.GetString("CTLS_INTERRU_2059")
        '
        'CtlCustomVScroll1
        '
        resources.ApplyResources(Me.CtlCustomVScroll1, "CtlCustomVScroll1")
        Me.CtlCustomVScroll1.Maximum = 9
        Me.CtlCustomVScroll1.Minimum = 1
        Me.CtlCustomVScroll1.Name = "CtlCustomVScroll1"
        Me.CtlCustomVScroll1.Value = 1
        '
        'CtlCustomVScroll2
        '
        resources.ApplyResources(Me.CtlCustomVScroll2, "CtlCustomVScroll2")
        Me.CtlCustomVScroll2.Maximum = 10
        Me.CtlCustomVScroll2.Minimum = 1
        Me.CtlCustomVScroll2.Name = "CtlCustomVScroll2"
        Me.CtlCustomVScroll2.Value = 5
        '
        'ctlSensorSettings
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.CtlCustomVScroll2)
        Me.Controls.Add(Me.CtlCustomVScroll1)
        Me.Controls.Add(Me.lblInterruptPeriod)
        Me.Controls.Add(Me.lblStartupDelay)
        Me.Controls.Add(Me.lblSensorResponse)
        Me.Controls.Add(Me.lblSensorModel)
        Me.Controls.Add(Me.txtInterruptPeriod)
        Me.Controls.Add(Me.txtStartupDelay)
        Me.Controls.Add(Me.cboSensorResponse)
        Me.Controls.Add(Me.cboSensorModel)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "ctlSensorSettings"
        resources.ApplyResources(Me, "$this")
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
