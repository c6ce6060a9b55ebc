Partial Class ctlACCNonWaterWindows
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel3 As UltraGroupBoxCustom
    Friend WithEvents ugdACCNWW As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents panButtons As UltraGroupBoxCustom
    Friend WithEvents btnAddAcc As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAcc As System.Windows.Forms.Button
    Friend WithEvents btnEditAcc As System.Windows.Forms.Button

    Friend WithEvents CtlNoWaterWindowIndicator1 As ctlNoWaterWindowIndicator
    Friend WithEvents CtlNoWaterWindowIndicator2 As ctlNoWaterWindowIndicator
    Friend WithEvents CtlNoWaterWindowIndicator3 As ctlNoWaterWindowIndicator
    Friend WithEvents CtlNoWaterWindowIndicator4 As ctlNoWaterWindowIndicator
    Friend WithEvents CtlNoWaterWindowIndicator5 As ctlNoWaterWindowIndicator
    Friend WithEvents CtlNoWaterWindowIndicator6 As ctlNoWaterWindowIndicator

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.Panel3 = New UltraGroupBoxCustom
        Me.CtlNoWaterWindowIndicator6 = New ctlNoWaterWindowIndicator
        Me.CtlNoWaterWindowIndicator5 = New ctlNoWaterWindowIndicator
        Me.CtlNoWaterWindowIndicator4 = New ctlNoWaterWindowIndicator
        Me.CtlNoWaterWindowIndicator3 = New ctlNoWaterWindowIndicator
        Me.CtlNoWaterWindowIndicator2 = New ctlNoWaterWindowIndicator
        Me.CtlNoWaterWindowIndicator1 = New ctlNoWaterWindowIndicator
        Me.ugdACCNWW = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.panButtons = New UltraGroupBoxCustom
        Me.btnAddAcc = New System.Windows.Forms.Button
        Me.btnDeleteAcc = New System.Windows.Forms.Button
        Me.btnEditAcc = New System.Windows.Forms.Button
        Me.Panel3.SuspendLayout()
        CType(Me.ugdACCNWW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator6)
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator5)
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator4)
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator3)
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator2)
        Me.Panel3.Controls.Add(Me.CtlNoWaterWindowIndicator1)
        Me.Panel3.Controls.Add(Me.ugdACCNWW)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(1, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(670, 408)
        Me.Panel3.TabIndex = 6
        '
        'CtlNoWaterWindowIndicator6
        '
        Me.CtlNoWaterWindowIndicator6.Location = New System.Drawing.Point(80, 264)
        Me.CtlNoWaterWindowIndicator6.Name = "CtlNoWaterWindowIndicator6"
        Me.CtlNoWaterWindowIndicator6.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator6.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator6.TabIndex = 2
        Me.CtlNoWaterWindowIndicator6.Tag = "6"
        '
        'CtlNoWaterWindowIndicator5
        '
        Me.CtlNoWaterWindowIndicator5.Location = New System.Drawing.Point(80, 224)
        Me.CtlNoWaterWindowIndicator5.Name = "CtlNoWaterWindowIndicator5"
        Me.CtlNoWaterWindowIndicator5.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator5.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator5.TabIndex = 2
        Me.CtlNoWaterWindowIndicator5.Tag = "5"
        '
        'CtlNoWaterWindowIndicator4
        '
        Me.CtlNoWaterWindowIndicator4.Location = New System.Drawing.Point(80, 176)
        Me.CtlNoWaterWindowIndicator4.Name = "CtlNoWaterWindowIndicator4"
        Me.CtlNoWaterWindowIndicator4.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator4.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator4.TabIndex = 2
        Me.CtlNoWaterWindowIndicator4.Tag = "4"
        '
        'CtlNoWaterWindowIndicator3
        '
        Me.CtlNoWaterWindowIndicator3.Location = New System.Drawing.Point(80, 136)
        Me.CtlNoWaterWindowIndicator3.Name = "CtlNoWaterWindowIndicator3"
        Me.CtlNoWaterWindowIndicator3.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator3.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator3.TabIndex = 2
        Me.CtlNoWaterWindowIndicator3.Tag = "3"
        '
        'CtlNoWaterWindowIndicator2
        '
        Me.CtlNoWaterWindowIndicator2.Location = New System.Drawing.Point(80, 88)
        Me.CtlNoWaterWindowIndicator2.Name = "CtlNoWaterWindowIndicator2"
        Me.CtlNoWaterWindowIndicator2.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator2.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator2.TabIndex = 2
        Me.CtlNoWaterWindowIndicator2.Tag = "2"
        '
        'CtlNoWaterWindowIndicator1
        '
        Me.CtlNoWaterWindowIndicator1.Location = New System.Drawing.Point(80, 48)
        Me.CtlNoWaterWindowIndicator1.Name = "CtlNoWaterWindowIndicator1"
        Me.CtlNoWaterWindowIndicator1.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator1.Size = New System.Drawing.Size(256, 24)
        Me.CtlNoWaterWindowIndicator1.TabIndex = 2
        Me.CtlNoWaterWindowIndicator1.Tag = "1"
        '
        'ugdACCNWW
        '
        Me.ugdACCNWW.Cursor = System.Windows.Forms.Cursors.Hand
        Appearance1.TextVAlign = Infragistics.Win.VAlign.Middle
        UltraGridBand1.Override.RowAppearance = Appearance1
        Me.ugdACCNWW.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.ugdACCNWW.DisplayLayout.MaxColScrollRegions = 1
        Me.ugdACCNWW.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ugdACCNWW.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugdACCNWW.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.ugdACCNWW.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.ugdACCNWW.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugdACCNWW.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugdACCNWW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugdACCNWW.Font = New System.Drawing.Font(GenericCommManager.I18n.GetSansSerifName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ugdACCNWW.Location = New System.Drawing.Point(0, 0)
        Me.ugdACCNWW.Name = "ugdACCNWW"
        Me.ugdACCNWW.Size = New System.Drawing.Size(670, 300)
        Me.ugdACCNWW.TabIndex = 1
        Me.ugdACCNWW.Text = GenericCommManager.I18n.GetString("CTLA_ACCNONW_1219")
        '
        'panButtons
        '
        Me.panButtons.Controls.Add(Me.btnAddAcc)
        Me.panButtons.Controls.Add(Me.btnDeleteAcc)
        Me.panButtons.Controls.Add(Me.btnEditAcc)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(1, 431)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(670, 32)
        Me.panButtons.TabIndex = 7
        '
        'btnAddAcc
        '
        Me.btnAddAcc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAcc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAddAcc.Location = New System.Drawing.Point(431, 4)
        Me.btnAddAcc.Name = "btnAddAcc"
        Me.btnAddAcc.TabIndex = 3
        Me.btnAddAcc.Text = GenericCommManager.I18n.GetString("TEST_ADD_229")
        '
        'btnDeleteAcc
        '
        Me.btnDeleteAcc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAcc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDeleteAcc.Location = New System.Drawing.Point(591, 4)
        Me.btnDeleteAcc.Name = "btnDeleteAcc"
        Me.btnDeleteAcc.TabIndex = 5
        Me.btnDeleteAcc.Text = GenericCommManager.I18n.GetString("ALAR_DELETE_836")
        '
        'btnEditAcc
        '
        Me.btnEditAcc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditAcc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEditAcc.Location = New System.Drawing.Point(511, 4)
        Me.btnEditAcc.Name = "btnEditAcc"
        Me.btnEditAcc.TabIndex = 4
        Me.btnEditAcc.Text = GenericCommManager.I18n.GetString("FRMC_EDIT_327")
        '
        'ctlACCNonWaterWindows
        '
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.Panel3)
        Me.DockPadding.All = 1
        Me.Name = "ctlACCNonWaterWindows"
        Me.Size = New System.Drawing.Size(672, 464)
        Me.Panel3.ResumeLayout(False)
        CType(Me.ugdACCNWW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
