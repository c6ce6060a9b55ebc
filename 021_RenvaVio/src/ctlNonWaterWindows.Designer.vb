Partial Class ctlNonWaterWindows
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

    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lvwNonWW As System.Windows.Forms.ListView
    Friend WithEvents colStartTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRepeats As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNotes As System.Windows.Forms.ColumnHeader

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlNonWaterWindows))
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.lvwNonWW = New System.Windows.Forms.ListView
        Me.colStartTime = New System.Windows.Forms.ColumnHeader
        Me.colEndTime = New System.Windows.Forms.ColumnHeader
        Me.colRepeats = New System.Windows.Forms.ColumnHeader
        Me.colNotes = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = GenericCommManager.I18n.GetString("TEST_ADD_229")
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Text = GenericCommManager.I18n.GetString("FRMC_EDIT_327")
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Text = GenericCommManager.I18n.GetString("ALAR_DELETE_836")
        '
        'lvwNonWW
        '
        resources.ApplyResources(Me.lvwNonWW, "lvwNonWW")
        Me.lvwNonWW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStartTime, Me.colEndTime, Me.colRepeats, Me.colNotes})
        Me.lvwNonWW.FullRowSelect = True
        Me.lvwNonWW.Name = "lvwNonWW"
        Me.lvwNonWW.UseCompatibleStateImageBehavior = False
        Me.lvwNonWW.View = System.Windows.Forms.View.Details
        '
        'colStartTime
        '
        resources.ApplyResources(Me.colStartTime, "colStartTime")
        Me.colStartTime.Text = GenericCommManager.I18n.GetString("FORM_STARTTI_62")
        '
        'colEndTime
        '
        resources.ApplyResources(Me.colEndTime, "colEndTime")
        Me.colEndTime.Text = GenericCommManager.I18n.GetString("CTLO_ENDTIME_1559")
        '
        'colRepeats
        '
        resources.ApplyResources(Me.colRepeats, "colRepeats")
        Me.colRepeats.Text = GenericCommManager.I18n.GetString("CTLN_REPEATS_2020")
        '
        'colNotes
        '
        resources.ApplyResources(Me.colNotes, "colNotes")
        Me.colNotes.Text = GenericCommManager.I18n.GetString("TOOL_NOTES_1126")
        '
        'ctlNonWaterWindows
        '
        Me.Controls.Add(Me.lvwNonWW)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnAdd)
        Me.Name = "ctlNonWaterWindows"
        resources.ApplyResources(Me, "$this")
        Me.Text = GenericCommManager.I18n.GetString("CTLN_EDITNON_2042")
        Me.ResumeLayout(False)

    End Sub

End Class
