<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlFenlazoSupportRequest
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlFenlazoSupportRequest))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtProduct = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlCreateZip = New System.Windows.Forms.Panel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.btnCreateZipFile = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlAddSupportFiles = New System.Windows.Forms.Panel
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.btnAddStandardFiles = New System.Windows.Forms.Button
        Me.btnDeleteFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlContactInfo = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.txtCountry = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblAddress = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.nameErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cityErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.EmailErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.stateErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.countryErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnAddFile = New System.Windows.Forms.Button
        Me.pnlTop.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlCreateZip.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAddSupportFiles.SuspendLayout()
        Me.pnlContactInfo.SuspendLayout()
        CType(Me.nameErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cityErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stateErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.countryErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.Controls.Add(Me.txtVersion)
        Me.pnlTop.Controls.Add(Me.Label6)
        Me.pnlTop.Controls.Add(Me.txtProduct)
        Me.pnlTop.Controls.Add(Me.Label5)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.Splitter1)
        Me.pnlTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(730, 69)
        Me.pnlTop.TabIndex = 0
        '
        'txtVersion
        '
        Me.txtVersion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtVersion.Location = New System.Drawing.Point(504, 37)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.ReadOnly = True
        Me.txtVersion.Size = New System.Drawing.Size(216, 20)
        Me.txtVersion.TabIndex = 0
        Me.txtVersion.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(449, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "CTLH_VERSION_1536"
        '
        'txtProduct
        '
        Me.txtProduct.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtProduct.Location = New System.Drawing.Point(76, 37)
        Me.txtProduct.Name = "txtProduct"
        Me.txtProduct.ReadOnly = True
        Me.txtProduct.Size = New System.Drawing.Size(304, 20)
        Me.txtProduct.TabIndex = 0
        Me.txtProduct.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(19, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(141, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "CTLH_PRODUCT_1537"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(730, 18)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "CTLH_ADVANCE_1538"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(730, 5)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlContactInfo, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlTop, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 158.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 52.28192!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.71807!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(736, 659)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Splitter5)
        Me.Panel3.Controls.Add(Me.pnlCreateZip)
        Me.Panel3.Controls.Add(Me.RichTextBox1)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.Splitter4)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Location = New System.Drawing.Point(3, 458)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(730, 198)
        Me.Panel3.TabIndex = 3
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 153)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(730, 5)
        Me.Splitter5.TabIndex = 10
        Me.Splitter5.TabStop = False
        '
        'pnlCreateZip
        '
        Me.pnlCreateZip.Controls.Add(Me.StatusStrip1)
        Me.pnlCreateZip.Controls.Add(Me.btnCreateZipFile)
        Me.pnlCreateZip.Controls.Add(Me.btnExit)
        Me.pnlCreateZip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCreateZip.Location = New System.Drawing.Point(0, 158)
        Me.pnlCreateZip.Name = "pnlCreateZip"
        Me.pnlCreateZip.Size = New System.Drawing.Size(730, 40)
        Me.pnlCreateZip.TabIndex = 9
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 16)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(441, 24)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(98, 19)
        Me.ToolStripStatusLabel1.Text = "FRMG_READY_890"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.AutoSize = False
        Me.ToolStripProgressBar1.AutoToolTip = True
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(250, 18)
        '
        'btnCreateZipFile
        '
        Me.btnCreateZipFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCreateZipFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateZipFile.Image = CType(resources.GetObject("btnCreateZipFile.Image"), System.Drawing.Image)
        Me.btnCreateZipFile.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCreateZipFile.Location = New System.Drawing.Point(441, 0)
        Me.btnCreateZipFile.Name = "btnCreateZipFile"
        Me.btnCreateZipFile.Size = New System.Drawing.Size(150, 40)
        Me.btnCreateZipFile.TabIndex = 9
        Me.btnCreateZipFile.Text = "CTLH_CREATES_1539"
        Me.btnCreateZipFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCreateZipFile.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(591, 0)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(139, 40)
        Me.btnExit.TabIndex = 10
        Me.btnExit.Text = "FRMD_EXIT_160"
        Me.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(22, 61)
        Me.RichTextBox1.MaxLength = 500
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(680, 76)
        Me.RichTextBox1.TabIndex = 8
        Me.RichTextBox1.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Gainsboro
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(730, 18)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "CTLH_DESCRIP_1540"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(730, 5)
        Me.Splitter4.TabIndex = 4
        Me.Splitter4.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(15, 38)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(137, 13)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "CTLH_PLEASED_1541"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.UltraGrid1)
        Me.Panel2.Controls.Add(Me.pnlAddSupportFiles)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Splitter3)
        Me.Panel2.Location = New System.Drawing.Point(3, 236)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(730, 216)
        Me.Panel2.TabIndex = 2
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.UltraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
        Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.UltraGrid1.DisplayLayout.UseFixedHeaders = True
        Me.UltraGrid1.Location = New System.Drawing.Point(4, 31)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(722, 127)
        Me.UltraGrid1.TabIndex = 9
        '
        'pnlAddSupportFiles
        '
        Me.pnlAddSupportFiles.Controls.Add(Me.CheckBox1)
        Me.pnlAddSupportFiles.Controls.Add(Me.btnAddStandardFiles)
        Me.pnlAddSupportFiles.Controls.Add(Me.btnDeleteFile)
        Me.pnlAddSupportFiles.Controls.Add(Me.btnAddFile)
        Me.pnlAddSupportFiles.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAddSupportFiles.Location = New System.Drawing.Point(0, 170)
        Me.pnlAddSupportFiles.Name = "pnlAddSupportFiles"
        Me.pnlAddSupportFiles.Size = New System.Drawing.Size(730, 46)
        Me.pnlAddSupportFiles.TabIndex = 8
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(185, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(160, 46)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "CTLH_AUTOMAT_1542"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'btnAddStandardFiles
        '
        Me.btnAddStandardFiles.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAddStandardFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddStandardFiles.Image = CType(resources.GetObject("btnAddStandardFiles.Image"), System.Drawing.Image)
        Me.btnAddStandardFiles.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddStandardFiles.Location = New System.Drawing.Point(345, 0)
        Me.btnAddStandardFiles.Name = "btnAddStandardFiles"
        Me.btnAddStandardFiles.Size = New System.Drawing.Size(143, 46)
        Me.btnAddStandardFiles.TabIndex = 0
        Me.btnAddStandardFiles.TabStop = False
        Me.btnAddStandardFiles.Text = "CTLH_ADDSTAN_1543"
        Me.btnAddStandardFiles.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddStandardFiles.UseVisualStyleBackColor = True
        Me.btnAddStandardFiles.Visible = False
        '
        'btnDeleteFile
        '
        Me.btnDeleteFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDeleteFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteFile.Image = CType(resources.GetObject("btnDeleteFile.Image"), System.Drawing.Image)
        Me.btnDeleteFile.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteFile.Location = New System.Drawing.Point(488, 0)
        Me.btnDeleteFile.Name = "btnDeleteFile"
        Me.btnDeleteFile.Size = New System.Drawing.Size(121, 46)
        Me.btnDeleteFile.TabIndex = 0
        Me.btnDeleteFile.TabStop = False
        Me.btnDeleteFile.Text = "CTLH_DELETEF_1544"
        Me.btnDeleteFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteFile.UseVisualStyleBackColor = True
        Me.btnDeleteFile.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(730, 18)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "CTLH_SUPPORT_1546"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(730, 5)
        Me.Splitter3.TabIndex = 4
        Me.Splitter3.TabStop = False
        '
        'pnlContactInfo
        '
        Me.pnlContactInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContactInfo.Controls.Add(Me.Label2)
        Me.pnlContactInfo.Controls.Add(Me.Splitter2)
        Me.pnlContactInfo.Controls.Add(Me.txtCountry)
        Me.pnlContactInfo.Controls.Add(Me.txtState)
        Me.pnlContactInfo.Controls.Add(Me.txtPhone)
        Me.pnlContactInfo.Controls.Add(Me.txtCity)
        Me.pnlContactInfo.Controls.Add(Me.txtAddress)
        Me.pnlContactInfo.Controls.Add(Me.txtEmail)
        Me.pnlContactInfo.Controls.Add(Me.Label12)
        Me.pnlContactInfo.Controls.Add(Me.Label11)
        Me.pnlContactInfo.Controls.Add(Me.Label10)
        Me.pnlContactInfo.Controls.Add(Me.Label9)
        Me.pnlContactInfo.Controls.Add(Me.lblAddress)
        Me.pnlContactInfo.Controls.Add(Me.Label8)
        Me.pnlContactInfo.Controls.Add(Me.txtName)
        Me.pnlContactInfo.Controls.Add(Me.Label7)
        Me.pnlContactInfo.Location = New System.Drawing.Point(3, 78)
        Me.pnlContactInfo.Name = "pnlContactInfo"
        Me.pnlContactInfo.Size = New System.Drawing.Size(730, 152)
        Me.pnlContactInfo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(730, 18)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "SYNC_CONTACT_697"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(730, 5)
        Me.Splitter2.TabIndex = 4
        Me.Splitter2.TabStop = False
        '
        'txtCountry
        '
        Me.txtCountry.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCountry.Location = New System.Drawing.Point(504, 115)
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(211, 20)
        Me.txtCountry.TabIndex = 7
        '
        'txtState
        '
        Me.txtState.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtState.Location = New System.Drawing.Point(504, 90)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(211, 20)
        Me.txtState.TabIndex = 6
        '
        'txtPhone
        '
        Me.txtPhone.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPhone.Location = New System.Drawing.Point(76, 115)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(305, 20)
        Me.txtPhone.TabIndex = 4
        '
        'txtCity
        '
        Me.txtCity.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCity.Location = New System.Drawing.Point(76, 90)
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(305, 20)
        Me.txtCity.TabIndex = 3
        '
        'txtAddress
        '
        Me.txtAddress.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtAddress.Location = New System.Drawing.Point(76, 66)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(639, 20)
        Me.txtAddress.TabIndex = 2
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtEmail.Location = New System.Drawing.Point(504, 43)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(211, 20)
        Me.txtEmail.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(447, 119)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(141, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "CTLH_COUNTRY_1548"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(15, 115)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(124, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "CTLH_PHONE_1549"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(447, 93)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "CTLH_STATE_1550"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(15, 93)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(109, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "CTLH_CITY_1551"
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddress.Location = New System.Drawing.Point(16, 69)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(140, 13)
        Me.lblAddress.TabIndex = 6
        Me.lblAddress.Text = "CTLH_ADDRESS_1552"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(447, 46)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "CTLH_EMAIL_1553"
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtName.Location = New System.Drawing.Point(76, 43)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(304, 20)
        Me.txtName.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 46)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(111, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "FRMC_NAME_294"
        '
        'nameErrProvider
        '
        Me.nameErrProvider.BlinkRate = 1000
        Me.nameErrProvider.ContainerControl = Me
        '
        'cityErrProvider
        '
        Me.cityErrProvider.BlinkRate = 1000
        Me.cityErrProvider.ContainerControl = Me
        '
        'EmailErrProvider
        '
        Me.EmailErrProvider.BlinkRate = 1000
        Me.EmailErrProvider.ContainerControl = Me
        '
        'stateErrProvider
        '
        Me.stateErrProvider.BlinkRate = 1000
        Me.stateErrProvider.ContainerControl = Me
        '
        'countryErrProvider
        '
        Me.countryErrProvider.BlinkRate = 1000
        Me.countryErrProvider.ContainerControl = Me
        '
        'btnAddFile
        '
        Me.btnAddFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAddFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddFile.Image = CType(resources.GetObject("btnAddFile.Image"), System.Drawing.Image)
        Me.btnAddFile.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddFile.Location = New System.Drawing.Point(609, 0)
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.Size = New System.Drawing.Size(121, 46)
        Me.btnAddFile.TabIndex = 0
        Me.btnAddFile.TabStop = False
        Me.btnAddFile.Text = "CTLH_ADDFILE_1545"
        Me.btnAddFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddFile.UseVisualStyleBackColor = True
        Me.btnAddFile.Visible = False
        '
        'ctlFenlazoSupportRequest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ctlFenlazoSupportRequest"
        Me.Size = New System.Drawing.Size(736, 659)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlCreateZip.ResumeLayout(False)
        Me.pnlCreateZip.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAddSupportFiles.ResumeLayout(False)
        Me.pnlAddSupportFiles.PerformLayout()
        Me.pnlContactInfo.ResumeLayout(False)
        Me.pnlContactInfo.PerformLayout()
        CType(Me.nameErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cityErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stateErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.countryErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlContactInfo As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtProduct As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlAddSupportFiles As System.Windows.Forms.Panel
    Friend WithEvents btnDeleteFile As System.Windows.Forms.Button
    Friend WithEvents pnlCreateZip As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents nameErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnAddStandardFiles As System.Windows.Forms.Button
    Friend WithEvents btnCreateZipFile As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents cityErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents EmailErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents stateErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents countryErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btnAddFile As System.Windows.Forms.Button
End Class
