Option Explicit On 

Partial Class frmAddDevice
    Inherits System.Windows.Forms.Form

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Dispose of this instance of the class
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' -----------------------------------------------------------------------------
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

    Friend WithEvents lblAddDevice As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents radSite As System.Windows.Forms.RadioButton
    Public WithEvents radController As System.Windows.Forms.RadioButton
    Public WithEvents radStation As System.Windows.Forms.RadioButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAddDevice As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddDevice))
        Me.lblAddDevice = New System.Windows.Forms.Label
        Me.radSite = New System.Windows.Forms.RadioButton
        Me.radController = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.radStation = New System.Windows.Forms.RadioButton
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.txtAddDevice = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAddDevice
        '
        Me.lblAddDevice.Location = New System.Drawing.Point(139, 84)
        Me.lblAddDevice.Name = "lblAddDevice"
        Me.lblAddDevice.Size = New System.Drawing.Size(316, 24)
        Me.lblAddDevice.TabIndex = 0
        Me.lblAddDevice.Text = "FRMA_ADDTO_867error"
        Me.lblAddDevice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAddDevice.Visible = False
        '
        'radSite
        '
        Me.radSite.Location = New System.Drawing.Point(12, 47)
        Me.radSite.Name = "radSite"
        Me.radSite.Size = New System.Drawing.Size(120, 24)
        Me.radSite.TabIndex = 1
        '
        'radController
        '
        Me.radController.Location = New System.Drawing.Point(12, 84)
        Me.radController.Name = "radController"
        Me.radController.Size = New System.Drawing.Size(120, 24)
        Me.radController.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(299, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "FRMA_OK_150error"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(380, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "FRMA_CANCEL_149error"
        '
        'radStation
        '
        Me.radStation.Location = New System.Drawing.Point(12, 121)
        Me.radStation.Name = "radStation"
        Me.radStation.Size = New System.Drawing.Size(120, 24)
        Me.radStation.TabIndex = 5
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtAddDevice)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAddDevice)
        Me.SplitContainer1.Panel1.Controls.Add(Me.radStation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.radController)
        Me.SplitContainer1.Panel1.Controls.Add(Me.radSite)
        Me.SplitContainer1.Panel1MinSize = 100
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Size = New System.Drawing.Size(467, 202)
        Me.SplitContainer1.SplitterDistance = 150
        Me.SplitContainer1.TabIndex = 8
        '
        'txtAddDevice
        '
        Me.txtAddDevice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAddDevice.Location = New System.Drawing.Point(143, 40)
        Me.txtAddDevice.Multiline = True
        Me.txtAddDevice.Name = "txtAddDevice"
        Me.txtAddDevice.ReadOnly = True
        Me.txtAddDevice.Size = New System.Drawing.Size(265, 55)
        Me.txtAddDevice.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "FRMA_SELECTA_868error"
        '
        'frmAddDevice
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(467, 202)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddDevice"
        Me.Text = "FRMA_ADDDEVI_869error"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
